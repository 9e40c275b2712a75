using System;
using System.Collections.Generic;
using System.Linq;
namespace Midarel.SFC.Extensions {
	public static class EnumerableExtensions {
		public static void Iterate<T>(this IEnumerable<T> source, Action<T> action) {
			foreach (var item in source) {
				action(item);
			}
		}
		public static void Iterate<T>(this IEnumerable<T> source, Action<T, int> action) {
			// The index counts from 0 in enumeration order.
			foreach (var item in source.Select((x, i) => new { Value = x, Index = i })) {
				action(item.Value, item.Index);
			}
		}
		public static bool IsEmpty<T>(this IEnumerable<T> source) {
			// Enumerates at most one element.
			return !source.Any();
		}
	}
}
