using System;
using System.Drawing;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// Buttonコントロールです。
	/// </summary>
	[Serializable()]
	[ToolboxBitmap(typeof(Button))]
	public abstract class AbstractButton : Button, IControl
	{
		#region コンストラクタ

		/// <summary>
		/// コンストラクタ
		/// </summary>
		protected AbstractButton() : base()
		{
		}

		#endregion
	}

	/// <summary>
	/// Buttonコントロールです。
	/// </summary>
	public class BasicButton : AbstractButton
	{
		#region コンストラクタ

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public BasicButton() : base()
		{
		}

		#endregion
	}
}
