/*
 * Extension checks that compare a DialogResult with exactly OK or exactly Cancel.
 */
using System.Windows.Forms;
namespace Midarel.SFC.Extensions {
	public static class DialogResultExtensions {
		public static bool IsOK(this DialogResult self) {
			return self == DialogResult.OK;
		}
		/// <summary>
		/// Abort, No, None and the other results count as neither OK nor Cancel.
		/// </summary>
		public static bool IsCancel(this DialogResult self) {
			return self == DialogResult.Cancel;
		}
	}
}
