/*
 * Sets one font face on a sheet and on all its header and footer areas, and records the sheet's
 * current face in a style collection. Load builds the font from the owning form's font name and
 * the sheet's own size, style, unit and character settings. If a stored entry for this form and
 * sheet names a face, that face replaces the form's name.
 */
using System.Drawing;
using GrapeCity.Win.ElTabelleSheet;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// スタイル情報を保存するクラスです。
	/// </summary>
	internal class StyleManager
	{
		#region メンバ変数の宣言
		private StyleCollection _style;
		#endregion

		/// <summary>
		/// スタイルコレクションを取得・設定します。
		/// </summary>
		public StyleCollection Style
		{
			get
			{
				return _style;
			}
			set
			{
				_style = value;
			}
		}

		#region コンストラクタ
		/// <summary>
		/// オブジェクトを初期化します。
		/// </summary>
		public StyleManager() : this( null )
		{
		}

		/// <summary>
		/// オブジェクトを初期化します。
		/// </summary>
		/// <param name="style">スタイルコレクションです。</param>
		public StyleManager( StyleCollection style )
		{
			_style = style;
		}
		#endregion

		/// <summary>
		/// スタイル情報をロードします。
		/// </summary>
		/// <param name="control">鏡の対象となるシートです。</param>
		public void Load( Sheet control )
		{
			// With no collection, the sheet keeps its current fonts.
			if ( Style == null )
				return;

			// The sheet must already be on a form, because FindForm's result is used directly.
			Font font = new Font( control.FindForm().Font.Name,
										control.Font.Size,
										control.Font.Style,
										control.Font.Unit,
										control.Font.GdiCharSet,
										control.Font.GdiVerticalFont );

			StyleEntity entity = Style.GetStyleEntity( new StyleEntity( control.FindForm().Name, control.Name ) );
			// A missing or empty stored name keeps the form's face, and only the face ever
			// changes, never size or style.
			if ( entity != null && entity.FontName != null && entity.FontName != string.Empty )
			{
				font = new Font( entity.FontName,
					control.Font.Size,
					control.Font.Style,
					control.Font.Unit,
					control.Font.GdiCharSet,
					control.Font.GdiVerticalFont );
			}

			control.Font = font;
			control.CornerHeaders.Font = font;
			control.CornerFooters.Font = font;
			control.ColumnHeaders.Font = font;
			control.ColumnFooters.Font = font;
			control.RowHeaders.Font = font;
			control.RowFooters.Font = font;
		}

		/// <summary>
		/// スタイル情報をセーブします。
		/// </summary>
		/// <param name="control">鏡の対象となるシートです。</param>
		public void Save( Sheet control )
		{
			// Style must be set and the sheet must be on a form. Only the font face is recorded.
			StyleEntity entity = new StyleEntity() { Window = control.FindForm().Name, Control = control.Name, FontName = control.Font.Name };
			Style.Add( entity );
		}
	}
}
