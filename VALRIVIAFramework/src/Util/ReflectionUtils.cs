using System;
using System.ComponentModel;
using System.Globalization;
using System.Reflection;

namespace VALRIVIA.Framework.Util
{
	/// <summary>
	/// リフレクションに関する機能を提供します。
	/// </summary>
	public static class ReflectionUtils
	{
		/// <summary>
		/// オブジェクトのプロパティの値を取得します。
		/// </summary>
		/// <param name="propertyName">プロパティ名（大文字小文字を区別しない。"A.B" のように入れ子のプロパティも指定可）</param>
		/// <param name="target">対象のオブジェクト</param>
		/// <returns>プロパティの値</returns>
		/// <exception cref="MissingMemberException">プロパティが無い場合</exception>
		public static object GetPropertyValue(string propertyName, object target)
		{
			object owner = target;
			string name = propertyName;
			ResolvePath(ref owner, ref name);
			return GetProperty(owner, name).GetValue(owner, null);
		}

		/// <summary>
		/// オブジェクトのプロパティに値を設定します。
		/// </summary>
		/// <remarks>
		/// A value of another type is converted to the property type first (enum from its name or
		/// number, other types through their TypeConverter or Convert.ChangeType, invariant culture).
		/// </remarks>
		/// <param name="propertyName">プロパティ名（大文字小文字を区別しない。"A.B" のように入れ子のプロパティも指定可）</param>
		/// <param name="target">対象のオブジェクト</param>
		/// <param name="value">設定する値</param>
		/// <exception cref="MissingMemberException">プロパティが無い場合</exception>
		public static void SetPropertyValue(string propertyName, object target, object value)
		{
			object owner = target;
			string name = propertyName;
			ResolvePath(ref owner, ref name);
			PropertyInfo property = GetProperty(owner, name);
			property.SetValue(owner, ConvertTo(value, property.PropertyType), null);
		}

		/// <summary>
		/// アセンブリ名と型名を指定してインスタンスを作成します。
		/// </summary>
		/// <remarks>
		/// Non-public types and constructors are found too, so an add-on can keep its classes
		/// internal.
		/// </remarks>
		/// <param name="assemblyName">アセンブリ名</param>
		/// <param name="typeName">型の完全名</param>
		/// <param name="args">コンストラクタの引数</param>
		/// <returns>作成したインスタンス。アセンブリや型が無い場合、または作成に失敗した場合は null。</returns>
		public static object CreateInstance(string assemblyName, string typeName, object[] args)
		{
			try
			{
				Assembly assembly = Assembly.Load(assemblyName);
				Type type = assembly.GetType(typeName, false);
				if (type == null) return null;
				return Activator.CreateInstance(type, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, args, CultureInfo.CurrentCulture);
			}
			catch (Exception)
			{
				return null;
			}
		}

		/// <summary>
		/// アセンブリ名と型名を指定して、引数なしのコンストラクタでインスタンスを作成します。
		/// </summary>
		/// <param name="assemblyName">アセンブリ名</param>
		/// <param name="typeName">型の完全名</param>
		/// <returns>作成したインスタンス。作成できない場合は null。</returns>
		public static object CreateInstance(string assemblyName, string typeName)
		{
			return CreateInstance(assemblyName, typeName, null);
		}

		/// <summary>
		/// 型が、指定した完全名の型であるか、その型から派生しているかを調べます。
		/// </summary>
		/// <param name="type">調べる型</param>
		/// <param name="baseTypeFullName">基本型の完全名</param>
		/// <returns>型自身または基本型のいずれかの完全名が一致する場合は true。</returns>
		public static bool IsInherited(Type type, string baseTypeFullName)
		{
			for (Type current = type; current != null; current = current.BaseType)
			{
				if (current.FullName == baseTypeFullName) return true;
			}
			return false;
		}

		private static void ResolvePath(ref object owner, ref string name)
		{
			int dot;
			while ((dot = name.IndexOf('.')) >= 0)
			{
				owner = GetProperty(owner, name.Substring(0, dot)).GetValue(owner, null);
				name = name.Substring(dot + 1);
			}
		}

		private static PropertyInfo GetProperty(object target, string name)
		{
			// An exact match wins over a match that differs only in case.
			Type type = target.GetType();
			PropertyInfo property = FindProperty(type, name, BindingFlags.Public | BindingFlags.Instance)
				?? FindProperty(type, name, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
			if (property == null)
			{
				throw new MissingMemberException(type.FullName, name);
			}
			return property;
		}

		private static PropertyInfo FindProperty(Type type, string name, BindingFlags flags)
		{
			try
			{
				return type.GetProperty(name, flags);
			}
			catch (AmbiguousMatchException)
			{
				// A property hidden with "new" (Shadows) in a derived class: the most derived wins.
				for (Type current = type; current != null; current = current.BaseType)
				{
					PropertyInfo property = current.GetProperty(name, flags | BindingFlags.DeclaredOnly);
					if (property != null) return property;
				}
				return null;
			}
		}

		private static object ConvertTo(object value, Type type)
		{
			if (value == null || type.IsInstanceOfType(value)) return value;

			Type target = Nullable.GetUnderlyingType(type) ?? type;
			if (target.IsEnum)
			{
				var text = value as string;
				return text != null ? Enum.Parse(target, text, true) : Enum.ToObject(target, value);
			}
			if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(target))
			{
				return Convert.ChangeType(value, target, CultureInfo.InvariantCulture);
			}
			TypeConverter converter = TypeDescriptor.GetConverter(target);
			if (converter.CanConvertFrom(value.GetType()))
			{
				return converter.ConvertFrom(null, CultureInfo.InvariantCulture, value);
			}
			return value;
		}
	}
}
