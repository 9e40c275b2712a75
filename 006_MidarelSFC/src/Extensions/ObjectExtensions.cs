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
		/// Sets the public property name of obj, converting value to the property's type.
		/// </summary>
		public static void SetPropertyValue(this object obj, string name, object value) {
			var property = obj.GetType().GetProperty(name);
			var type = Nullable.GetUnderlyingType(property.PropertyType) ?? property.PropertyType;
			if (value != null && !type.IsInstanceOfType(value)) {
				value = type.IsEnum ? Enum.ToObject(type, value) : Convert.ChangeType(value, type);
			}
			property.SetValue(obj, value);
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
