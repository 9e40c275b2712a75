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

			// Depth-first: each control's own name is compared before its children are searched,
			// so a container whose name matches is returned itself.
			foreach(Control c in parent.Controls)
			{
				if (c.Name == name)
				{
					ctrl = c;
				}
				else if (c.Controls.Count > 0)
				{
					ctrl = Util.FormsUtils.FindControl(c, name);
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
