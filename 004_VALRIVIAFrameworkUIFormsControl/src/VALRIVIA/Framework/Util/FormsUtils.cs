using System.Windows.Forms;

namespace VALRIVIA.Framework.Util
{
	/// <summary>
	/// WindowsForms用の有用関数群を提供します。
	/// </summary>
	public class FormsUtils
	{
		/// <summary>
		/// 指定されたコントロールの子コントロールの中から、
		/// 指定されたコントロール名に一致するコントロールを返します。
		/// </summary>
		/// <remarks>
		/// <para>指定されたコントロールから見て、コントロール名が一致する
		/// 子孫コントロールを探索し返します。</para>
		/// </remarks>
		/// <param name="parent">指定したいコントロール</param>
		/// <param name="name">コントロール名</param>
		/// <returns>指定されたコントロール名に一致するコントロール。
		/// 一致するものがなければ null。</returns>
		public static Control FindControl(Control parent, string name)
		{
			Control ctrl = null;

			// Depth-first: a control with children is searched only through its children, so a
			// container whose own name matches is never returned.
			foreach(Control c in parent.Controls)
			{
				if (c.Controls.Count > 0)
				{
					ctrl = Util.FormsUtils.FindControl(c, name);
				}
				else if (c.Name == name)
				{
					ctrl = c;
				}

				// Stops at the first match, so with duplicate names the earliest in Controls order
				// wins.
				if (ctrl != null)
				{
					break;
				}
			}

			return ctrl;
		}
	}
}
