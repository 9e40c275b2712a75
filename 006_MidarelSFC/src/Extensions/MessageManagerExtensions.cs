/*
 * Lets callers pass MessageID values to MessageManager. Each overload casts the ID to its numeric
 * value and hands it to the matching int overload, along with the same buttons, icon, default
 * button or arguments.
 */
using VALRIVIA.Framework.UI.Forms.Control;
using System.Windows.Forms;
namespace Midarel.SFC.Extensions {
	public static class MessageManagerExtensions {
		public static DialogResult Show(this MessageManager self, MessageID id) {
			return self.Show((int)id);
		}
		public static DialogResult Show(this MessageManager self, MessageID id, MessageBoxButtons buttons) {
			return self.Show((int)id, buttons);
		}
		public static DialogResult Show(this MessageManager self, MessageID id, MessageBoxButtons buttons, MessageBoxIcon icon) {
			return self.Show((int)id, buttons, icon);
		}
		public static DialogResult Show(this MessageManager self, MessageID id, MessageBoxButtons buttons, MessageBoxIcon icon, MessageBoxDefaultButton defaultButton) {
			return self.Show((int)id, buttons, icon, defaultButton);
		}
		public static string GetMessage(this MessageManager self, MessageID id) {
			return self.GetMessage((int)id);
		}
		public static string GetMessage(this MessageManager self, MessageID id, params object[] args) {
			return self.GetMessage((int)id, args);
		}
	}
}
