using System.ComponentModel;

namespace VALRIVIA.Framework.Globalization
{
	/// <summary>
	/// デザイナで日付と時刻の書式パターンを一覧から選べるようにする型コンバータです。
	/// </summary>
	/// <remarks>
	/// The list holds the standard .NET date and time format strings; any other custom pattern
	/// can still be typed in.
	/// </remarks>
	public class DateTimePatternConvertor : StringConverter
	{
		private static readonly string[] Patterns =
		{
			"d", "D", "f", "F", "g", "G", "M", "o", "R", "s", "t", "T", "u", "U", "Y"
		};

		/// <inheritdoc />
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			return true;
		}

		/// <inheritdoc />
		public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
		{
			return false;
		}

		/// <inheritdoc />
		public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			return new StandardValuesCollection(Patterns);
		}
	}
}
