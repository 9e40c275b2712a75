/*
 * Shows status text for each cell from a resource collection in a tool strip item as the user
 * moves through a sheet. Load hooks handlers to the sheet's EnteredCell and LeaveCell events, but
 * only when Resource and StatusStripItem are both already set. Entering a cell looks up text keyed
 * by form name, sheet name, column and row. Leaving a cell looks up a form-level entry, shows its
 * text if found, and otherwise clears the item.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using VALRIVIA.Framework.Globalization.Localizer;
using GrapeCity.Win.ElTabelleSheet;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// ステータス情報を保存するクラスです。
	/// </summary>
	internal class StatusStripManager
	{
		#region メンバ変数の宣言
		private ToolStripItem _statusStripItem;
		private ResourceCollection _resource;
		#endregion
	
		/// <summary>
		/// フォーム内に格納されている ToolStripLabel コントロールを取得・設定します。
		/// </summary>
		[CategoryAttribute( "フレームワーク拡張" )]
		[DescriptionAttribute( "フォーム内に格納されている ToolStripLabel コントロールを取得します。" )]
		public ToolStripItem StatusStripItem
		{
			get
			{
				return _statusStripItem;
			}
			set
			{
				_statusStripItem = value;
			}
		}

		/// <summary>
		/// リソース管理コレクションを取得・設定します。
		/// </summary>
		public ResourceCollection Resource
		{
			get
			{
				return _resource;
			}
			set
			{
				_resource = value;
			}
		}

		#region コンストラクタ
		/// <summary>
		/// オブジェクトを初期化します。
		/// </summary>
		public StatusStripManager() : this( null, null )
		{
		}

		/// <summary>
		/// オブジェクトを初期化します。
		/// </summary>
		/// <param name="statusStrip">ステータスに使用する ToolStripLabel 型のコントロールです。</param>
		/// <param name="resource">文字列管理オブジェクトです。</param>
		public StatusStripManager( ToolStripItem statusStrip, ResourceCollection resource )
		{
			_statusStripItem = statusStrip;
			_resource = resource;
		}
		#endregion

		/// <summary>
		/// ステータス情報をロードします。
		/// </summary>
		/// <param name="control">鏡の対象となるシートです。</param>
		public void Load( Sheet control )
		{
			// If either is null at this point, no handlers are attached, and setting them later
			// has no effect until Load is called again.
			if ( Resource == null || StatusStripItem == null )
				return;

			// Each call adds another pair of handlers, so calling Load twice on one sheet runs
			// every handler twice.
			control.EnteredCell += new EventHandler(OnEnteredCell);
			control.LeaveCell += new LeaveCellEventHandler(OnLeaveCell);
		}

		private void OnEnteredCell( object sender, EventArgs e )
		{
			// This is checked again because both properties can still be changed after Load.
			if ( Resource == null || StatusStripItem == null )
				return;

			Sheet sheet = (Sheet)sender;
			// Sheets not yet placed on a form are skipped, because the form name is part of the
			// lookup key.
			if ( sheet == null || (sheet as System.Windows.Forms.Control).FindForm() == null )
				return;

			Position active = sheet.ActivePosition;
			// Column and row become strings, so column 2, row 5 is looked up as "2" and "5" for
			// this form and sheet. With no match, the current text stays as it is.
			ResourceEntity entity = Resource.GetResourceEntity( new ResourceEntity( (sheet as System.Windows.Forms.Control).FindForm().Name, sheet.Name, active.Column.ToString(), active.Row.ToString(  ) ) );
			if ( entity != null )
			{
				StatusStripItem.Text = entity.Text;
			}
		}

		private void OnLeaveCell( object sender, LeaveCellEventArgs e )
		{
			if ( Resource == null || StatusStripItem == null )
				return;

			Sheet sheet = (Sheet)sender;
			if ( sheet == null || ( sheet as System.Windows.Forms.Control ).FindForm() == null )
				return;

			// This key pairs the form name with "*" instead of sheet and cell, so one entry can
			// supply the text for leaving any cell on the form.
			ResourceEntity entity = Resource.GetResourceEntity( new ResourceEntity( ( sheet as System.Windows.Forms.Control ).FindForm().Name, "*" ) );
			if ( entity != null )
			{
				StatusStripItem.Text = entity.Text;
			}
			else
			{
				StatusStripItem.Text = String.Empty;
			}
		}
	}
}
