using System;
namespace Midarel.SFC.Extensions {
	public static class ObjectExtensions {
		/// <summary>
		/// A null obj returns defaultValue and func is not called.
		/// </summary>
		public static TResult GetOrDefault<TSource, TResult>(this TSource obj, Func<TSource, TResult> func, TResult defaultValue = default(TResult)) {
			if (obj != null) {
				return func(obj);
			}
			return defaultValue;
		}
	}
}
