using System;
namespace Midarel.SFC.Extensions {
	public static class ObjectExtensions {
		/// <summary>
		/// Calls action with obj unless obj is null.
		/// </summary>
		public static void ExistAction<T>(this T obj, Action<T> action) where T : class {
			if (obj != null) {
				action(obj);
			}
		}
		/// <summary>
		/// Sets the public property name of obj, converting value to the property's type (see
		/// VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue).
		/// </summary>
		public static void SetPropertyValue(this object obj, string name, object value) {
			VALRIVIA.Framework.Util.ReflectionUtils.SetPropertyValue(name, obj, value);
		}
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
