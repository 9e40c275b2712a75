using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// スタイル定義に基づいて、フォームおよびコントロールのフォントを設定するクラスです。
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class StyleManager
	{
		#region メンバ

		private ControlMappingCollection _controls;
		private StyleCollection _style;
		private ApplicableTarget _applicableTarget = ApplicableTarget.FormsAndComponents;

		//ピボット用
		private object _instance;

		#endregion

		#region プロパティ

		/// <summary>
		/// 管理するコントロールを取得または設定します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[Description("フォームおよびコントロール内に格納されているコントロールのコレクションを取得します。")]
		public ControlMappingCollection Controls
		{
			get { return _controls; }
			set { _controls = value; }
		}

		/// <summary>
		/// スタイルの適用対象を取得または設定します。
		/// </summary>
		[DefaultValue(ApplicableTarget.FormsAndComponents)]
		public ApplicableTarget ApplicableTarget
		{
			get { return _applicableTarget; }
			set { _applicableTarget = value; }
		}

		/// <summary>
		/// スタイルコレクションを取得または設定します。
		/// </summary>
		public StyleCollection Style
		{
			get { return _style; }
			set
			{
				_style = value;
				// The grid add-on keeps its own copy of the styles, handed on through its Style
				// property.
				if (_instance != null)
				{
					_instance.GetType().GetProperty("Style").SetValue(_instance, value, null);
				}
			}
		}

		#endregion

		#region コンストラクタ

		/// <summary>
		/// <see cref="StyleManager"/> クラスの、空で、初期の状態を表す新しいインスタンスを初期化します。
		/// </summary>
		public StyleManager() : this(null)
		{
		}

		/// <summary>
		/// コントロールのコレクションを指定して、<see cref="StyleManager"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <param name="controls">管理するコントロールのコレクション</param>
		public StyleManager(ControlMappingCollection controls) : this(controls, null)
		{
		}

		/// <summary>
		/// コントロールのコレクションとスタイルコレクションを指定して、<see cref="StyleManager"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <param name="controls">管理するコントロールのコレクション</param>
		/// <param name="style">スタイルコレクション</param>
		public StyleManager(ControlMappingCollection controls, StyleCollection style)
		{
			_controls = controls;
			_style = style;

			// The grid add-on modules are tried in the same order as for the other managers.
			if (_instance == null)
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.ElTabelle",
					"VALRIVIA.Framework.UI.Forms.Control.StyleManager", new object[] { Style });
			if (_instance == null)
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.ElTabelle.v41",
					"VALRIVIA.Framework.UI.Forms.Control.StyleManager", new object[] { Style });
			if (_instance == null)
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v13.1",
					"VALRIVIA.Framework.UI.Forms.Control.StyleManager", new object[] { Style });
			if (_instance == null)
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v13.2",
					"VALRIVIA.Framework.UI.Forms.Control.StyleManager", new object[] { Style });
			if (_instance == null)
				_instance = ReflectionUtils.CreateInstance("sybeVel.UI.Forms.NetAdvantage.v18.1",
					"VALRIVIA.Framework.UI.Forms.Control.StyleManager", new object[] { Style });
		}

		#endregion

		#region 公開メソッド

		/// <summary>
		/// スタイルの内容をフォームおよびコントロールに反映します。
		/// </summary>
		public void Load()
		{
			if (Style == null || Controls == null) return;

			foreach (ControlMapping item in Controls)
			{
				System.Windows.Forms.Control ctrl = item.Control;
				if (ctrl == null) continue;

				if (ctrl is Form)
				{
					// The form's own entry has an empty control name.
					SetFont(ctrl, Style.GetStyleEntity(ctrl.Name, string.Empty));
				}
				else if (ApplicableTarget == ApplicableTarget.FormsAndComponents && ctrl.FindForm() != null)
				{
					if (ReflectionUtils.IsInherited(ctrl.GetType(), "GrapeCity.Win.ElTabelle.Sheet")
						|| ReflectionUtils.IsInherited(ctrl.GetType(), "GrapeCity.Win.ElTabelleSheet.Sheet")
						|| ReflectionUtils.IsInherited(ctrl.GetType(), "Infragistics.Win.UltraWinGrid.UltraGrid"))
					{
						if (_instance != null)
						{
							_instance.GetType().GetMethod("Load", new[] { ctrl.GetType() })?.Invoke(_instance, new object[] { ctrl });
						}
					}
					else
					{
						SetFont(ctrl, Style.GetStyleEntity(ctrl.FindForm().Name, ctrl.Name));
					}
				}
			}
		}

		#endregion

		#region 内部メソッド

		/// <summary>
		/// エンティティのフォント名をコントロールに設定します。
		/// </summary>
		/// <param name="ctrl">設定するコントロール</param>
		/// <param name="entity">スタイル エンティティ</param>
		private static void SetFont(System.Windows.Forms.Control ctrl, StyleEntity entity)
		{
			// Only the face changes; size, style, unit and character set stay the control's own.
			if (entity == null || string.IsNullOrEmpty(entity.FontName)) return;

			Font font = ctrl.Font;
			ctrl.Font = new Font(entity.FontName, font.Size, font.Style, font.Unit, font.GdiCharSet, font.GdiVerticalFont);
		}

		#endregion
	}
}
