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
		/// <summary>
		/// The item at index, or defaultValue when index is outside the list (or the list is null).
		/// </summary>
		public static T GetIndexItem<T>(this IList<T> source, int index, T defaultValue = default(T)) {
			return source != null && index >= 0 && index < source.Count ? source[index] : defaultValue;
		}
		/// <summary>
		/// source followed by items when condition holds, else source alone.
		/// </summary>
		public static IEnumerable<T> ConcatOrSelf<T>(this IEnumerable<T> source, bool condition, params T[] items) {
			return condition ? source.Concat(items) : source;
		}
		/// <summary>
		/// The largest selected value, or defaultValue for an empty source.
		/// </summary>
		public static TResult MaxOrDefault<T, TResult>(this IEnumerable<T> source, Func<T, TResult> selector, TResult defaultValue = default(TResult)) {
			var values = source.Select(selector).ToArray();
			return values.Length == 0 ? defaultValue : values.Max();
		}
		public static void AddOrUpdate<TKey, TValue>(this IDictionary<TKey, TValue> source, TKey key, TValue value) {
			source[key] = value;
		}
		/// <summary>
		/// Adds the entry only when the key is not there yet.
		/// </summary>
		public static void AddWithContains<TKey, TValue>(this IDictionary<TKey, TValue> source, TKey key, TValue value) {
			if (!source.ContainsKey(key)) {
				source.Add(key, value);
			}
		}
		/// <summary>
		/// Adds the item only when the list does not hold it yet.
		/// </summary>
		public static void AddWithContains<T>(this ICollection<T> source, T item) {
			if (!source.Contains(item)) {
				source.Add(item);
			}
		}
		public static bool IsEmpty<T>(this IEnumerable<T> source) {
			// Enumerates at most one element.
			return !source.Any();
		}
	}
}
