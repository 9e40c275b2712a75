/*
 * Shows help text in a status bar label while a control has focus. It looks up text in a
 * ResourceCollection by form name and control name, and falls back to a form-wide "*" entry, or
 * clears the label, when focus is lost. The label is the first ToolStripLabel of the first
 * StatusStrip found in Controls, and it is searched again on every access. Load attaches focus
 * handlers to each ordinary control. It hands grid controls, recognised by base type name, to a
 * helper object created by reflection in the constructor. The Controls and Resource setters pass
 * the current label and resources on to that helper.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// マウス位置の解説表示機能を提供クラス
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class StatusStripManager
	{
		private ControlMappingCollection _controls;
		private ResourceCollection _resource;

        //ピボット用
        private object _instance;

		/// <summary>
		/// フォームおよびコントロール内に格納されているコントロールのコレクションを取得します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[Description("フォームおよびコントロール内に格納されているコントロールのコレクションを取得します。")]
		public ControlMappingCollection Controls
		{
			get { return this._controls; }
			set
			{
				this._controls = value;
				// StatusStripItem is derived from Controls, so changing Controls can change which
				// label the helper should write to.
				if (this._instance != null)
				{
					// Keeps the status label used by the grid handler in step with these controls.
					this._instance.GetType().GetProperty("StatusStripItem").SetValue(this._instance, this.StatusStripItem, null);
				}
			}
		}

		/// <summary>
		/// リソース エンティティのコレクションを取得または設定します。
		/// </summary>
		public ResourceCollection Resource
		{
			get { return this._resource; }
			set
			{
				this._resource = value;
				if (this._resource != null)
				{
					this._resource.Sort();
				}

                //--------------------------------------------------------
                // ピボット対応用コード
                //--------------------------------------------------------
                if (this._instance != null)
                {
                    // The helper receives the sorted collection, because Sort ran on the same
                    // object above.
                    this._instance.GetType().GetProperty("Resource").SetValue(this._instance, value, null);
                }
			}
		}

		/// <summary>
		/// フォーム内に格納されている <see cref="StatusStrip"/> コントロールのコレクションを取得します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[Description("フォーム内に格納されている Windows ステータス バー コントロールを取得します。")]
		public StatusStrip StatusStrip
		{
			get
			{
				if (this.Controls != null)
				{
					// Returns the first StatusStrip in mapping order; later ones are ignored.
					foreach (ControlMapping map in this.Controls)
					{
						if (map.Control is StatusStrip)
						{
							return (StatusStrip)map.Control;
						}
					}
				}
				return null;
			}
		}

		/// <summary>
		/// フォーム内に格納されている <see cref="ToolStrip"/> コントロールのラベルを取得します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[Description("フォーム内に格納されている ToolStripLabel コントロールを取得します。")]
		public ToolStripItem StatusStripItem
		{
			get
			{
				if (this.StatusStrip != null)
				{
					// ToolStripStatusLabel derives from ToolStripLabel, so the usual status bar
					// label matches here; the first label in item order wins.
					foreach (ToolStripItem item in this.StatusStrip.Items)
					{
						if (item is ToolStripLabel)
						{
							return item;
						}
					}
				}
				return null;
			}
		}

		/// <summary>
		/// <see cref="StatusStripManager"/> クラスの、空で、初期の状態を表す新しいインスタンスを初期化します。
		/// </summary>
		public StatusStripManager()
			: this(null)
		{
		}

		/// <summary>
		/// コントロールのコレクションを指定して、<see cref="StatusStripManager"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <param name="controls">コントロールのコレクション</param>
		public StatusStripManager(ControlMappingCollection controls)
			: this(controls, null)
		{
		}

		/// <summary>
		/// コントロールのコレクションとリソースのコレクションを指定して、<see cref="StatusStripManager"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <param name="controls">コントロールのコレクション</param>
		/// <param name="resource">リソースのコレクション</param>
		public StatusStripManager(ControlMappingCollection controls, ResourceCollection resource)
		{
			this._controls = controls;
			// Assigned through Resource so the collection is sorted. _instance is still null at
			// this point, so nothing is pushed; the helper gets the resources through its
			// constructor arguments below.
			this.Resource = resource;

            //--------------------------------------------------------
            // ピボット対応用コード
            //--------------------------------------------------------
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.ElTabelle",
                "VALRIVIA.Framework.UI.Forms.Control.StatusStripManager", new object[] { this.StatusStripItem, this.Resource });
            // Each attempt runs only if all earlier ones returned null, so the first assembly in
            // this order that yields an instance is kept. If none does, grid controls get no
            // status text.
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.ElTabelle.v41",
                    "VALRIVIA.Framework.UI.Forms.Control.StatusStripManager", new object[] { this.StatusStripItem, this.Resource });
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v13.1",
                    "VALRIVIA.Framework.UI.Forms.Control.StatusStripManager", new object[] { this.StatusStripItem, this.Resource });
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v13.2",
                    "VALRIVIA.Framework.UI.Forms.Control.StatusStripManager", new object[] { this.StatusStripItem, this.Resource });
            if (this._instance == null)
                this._instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v18.1",
                    "VALRIVIA.Framework.UI.Forms.Control.StatusStripManager", new object[] { this.StatusStripItem, this.Resource });
        }

		#region 初期処理		--------------------------------------------------------
        /// <summary>
        /// 初期処理を実行します。
        /// </summary>
		public void Load()
		{
			// 必須項目が無ければ何もしない
			if (this.Resource == null || this.StatusStripItem == null)
				return;

			//	メッセージを設定
            foreach (ControlMapping mapping in this.Controls)
            {
                System.Windows.Forms.Control con = mapping.Control;
                // Controls not yet placed on a form are skipped, because their lookup key needs
                // the form name.
                if (con != null && con.FindForm() != null)
                {
                    // ElTabelle シートかどうか
                    if (ReflectionUtils.IsInherited(con.GetType(), "GrapeCity.Win.ElTabelle.Sheet") ||
                        ReflectionUtils.IsInherited(con.GetType(), "GrapeCity.Win.ElTabelleSheet.Sheet") ||
                        ReflectionUtils.IsInherited(con.GetType(), "Infragistics.Win.UltraWinGrid.UltraGrid"))
                    {
                        if (this._instance != null)
                        {
                            // The helper method is found by name and the control's runtime type; a
                            // missing method makes this call a no-op.
                            this._instance.GetType().GetMethod("Load", new[] { con.GetType() })?.Invoke(this._instance, new object[] { con });
                        }
                    }
                    else 
                    {
                        // フォーカス取得
                        con.GotFocus += this.OnGotFocus;
                        // フォーカス損失
                        con.LostFocus += this.OnLostFocus;
                    }
                }
            }

		}

		/// <summary>
		/// フォーカスを得たときにメッセージを設定する
		/// </summary>
		private void OnGotFocus(object sender, System.EventArgs e)
		{
			// 必須項目が無ければ何もしない
			if (this.Resource == null || this.StatusStripItem == null)
				return;

			// キャスト
			System.Windows.Forms.Control control = (System.Windows.Forms.Control) sender;
			// The form is checked again at event time, since the control may have been removed
			// from its form after Load.
			if (control == null || control.FindForm() == null)
				return;

			// キーに該当するエンティティを取得
			ResourceEntity entity = this.Resource.GetResourceEntity( 
										new ResourceEntity( control.FindForm().Name, control.Name ));

			// 見つかった場合のみメッセージ表示
			if (entity != null)
			{
				// When no entry matches, the label keeps whatever text it had before.
				this.StatusStripItem.Text = entity.Text;
			}
		}

		/// <summary>
		/// フォーカスを失ったときにメッセージを消去する
		/// </summary>
		private void OnLostFocus(object sender, EventArgs e)
		{
			// 必須項目が無ければ何もしない
			if (this.Resource == null || this.StatusStripItem == null)
				return;

			// キャスト
			System.Windows.Forms.Control control = (System.Windows.Forms.Control) sender;
			// On losing focus, the text is looked up under the form name with "*" as the control
			// name.
			if (control == null || control.FindForm() == null)
				return;

			// キーに該当するエンティティを取得
			ResourceEntity entity = this.Resource.GetResourceEntity( 
										new ResourceEntity( control.FindForm().Name, "*" ));
	
			// 見つかった場合
			if (entity != null)
			{
				// The form-wide "*" text takes the place of the control's text; the label is
				// cleared only when that entry is missing.
				this.StatusStripItem.Text = entity.Text;
				return;
			}

			// 無かった場合はメッセージ消去
			this.StatusStripItem.Text = string.Empty;

		}
		#endregion 初期処理
	}
}
