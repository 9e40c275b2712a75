using System;
namespace Midarel.SFC.Extensions {
	/// <summary>
	/// Holding numbers inside a range.
	/// </summary>
	public static class NumericExtensions {
		/// <summary>
		/// self held between lower and upper (note the order: the upper bound comes first).
		/// </summary>
		public static int WithIn(this int self, int upper, int lower) {
			return self.WithInUpper(upper).WithInLower(lower);
		}
		public static int WithInUpper(this int self, int upper) {
			return Math.Min(self, upper);
		}
		public static int WithInLower(this int self, int lower = 0) {
			return Math.Max(self, lower);
		}
		public static double WithIn(this double self, double upper, double lower) {
			return self.WithInUpper(upper).WithInLower(lower);
		}
		public static double WithInUpper(this double self, double upper) {
			return Math.Min(self, upper);
		}
		public static double WithInLower(this double self, double lower = 0) {
			return Math.Max(self, lower);
		}
	}
}
