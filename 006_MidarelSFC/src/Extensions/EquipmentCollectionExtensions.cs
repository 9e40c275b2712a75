/*
 * Finds the first equipment whose frequency equals the node state's and whose customer matches it
 * without regard to case, or null when none does.
 */
using System;
using System.Linq;
using Midarel.Entity;
using Midarel.SFC.Entity;
namespace Midarel.SFC.Extensions {
	public static class EquipmentCollectionExtensions {
		public static EquipmentEntity GetEquipment(this EquipmentCollection self, NodeStateEntity nodeState) {
			return self.Items.FirstOrDefault(e => e.Frequency == nodeState.Frequency && e.Customer.Equals(nodeState.Customer, StringComparison.OrdinalIgnoreCase));
		}
	}
}
