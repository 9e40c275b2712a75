/*
 * Splits the entity's value at each separator, a comma unless another is given.
 */
using System;
namespace Midarel.SFC.Extensions {
	public static class FormatEntityExtensions {
		public static string[] Values(this Midarel.Entity.FormatEntity self, char separator = ',') {
			return self.Value.Split(new char[] {
				separator
			});
		}
	}
}
