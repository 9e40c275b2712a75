using System;
using System.Reflection;

namespace VALRIVIA.Framework.Attribute
{
	/// <summary>
	/// 列挙体のメンバに値を関連付ける属性です。
	/// </summary>
	[AttributeUsage(AttributeTargets.Field, AllowMultiple = false, Inherited = false)]
	public sealed class ValueAttribute : System.Attribute
	{
		private readonly object _value;

		/// <summary>
		/// 値を持たない属性を作成します。
		/// </summary>
		public ValueAttribute()
		{
		}

		/// <summary>
		/// 値を指定して属性を作成します。
		/// </summary>
		/// <param name="value">関連付ける値</param>
		public ValueAttribute(object value)
		{
			_value = value;
		}

		/// <summary>
		/// 関連付けられた値を取得します。
		/// </summary>
		public object Value
		{
			get { return _value; }
		}

		/// <summary>
		/// 列挙値に付けられた <see cref="ValueAttribute"/> の値を取得します。
		/// </summary>
		/// <param name="value">列挙値</param>
		/// <returns>属性の値。属性が無い場合、または値が単独のメンバでない場合は null。</returns>
		public static object GetValueAttribute(Enum value)
		{
			if (value == null) return null;

			// Only a value that names a single member has a field; a combination of flags has none.
			string name = Enum.GetName(value.GetType(), value);
			if (name == null) return null;

			FieldInfo field = value.GetType().GetField(name, BindingFlags.Public | BindingFlags.Static);
			if (field == null) return null;

			var attribute = (ValueAttribute)System.Attribute.GetCustomAttribute(field, typeof(ValueAttribute), false);
			return attribute == null ? null : attribute.Value;
		}
	}
}
