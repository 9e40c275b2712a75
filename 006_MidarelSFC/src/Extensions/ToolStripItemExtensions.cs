/*
 * Enables an item when its EnabledOperationType tag contains every flag of type. Items without
 * such a tag keep their state.
 */
using System.Windows.Forms;
namespace Midarel.SFC.Extensions {
	public static class ToolStripItemExtensions {
		public static void ChangeEnabled(this ToolStripItem self, EnabledOperationType type) {
			if (!(self.Tag is EnabledOperationType)) {
				return;
			}
			self.Enabled = ((EnabledOperationType)self.Tag).HasFlag(type);
		}
	}
}
