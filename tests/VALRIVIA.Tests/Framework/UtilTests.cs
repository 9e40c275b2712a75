/*
 * Fixes the results of the static helpers of the Util namespace for set inputs: culture-specific
 * number and currency text, date element order, string increments and alphabet columns, rounding
 * modes, and reflection over a nested internal type. Calls that read the thread culture are
 * wrapped in CultureScope. The other calls are given a NumberFormatInfo or an order string
 * directly.
 */
using System;
using System.Globalization;
using VALRIVIA.Framework.Util;
using Xunit;

namespace VALRIVIA.Tests.Framework
{
	public class UtilTests
	{
		[Fact]
		public void NumberTextIsReadInTheGivenFormat()
		{
			NumberFormatInfo german = new CultureInfo("de-DE").NumberFormat;
			// With German separators the comma is the decimal mark, surrounding spaces are trimmed
			// and the result is written with a dot. "1.234,5" is expected to give null, so group
			// separators aren't accepted here.
			Assert.Equal("-12.5", NumberUtils.ToDoubleString(" -12,5 ", german));
			Assert.Equal("0.5", NumberUtils.ToDoubleString(",5", german));
			Assert.Null(NumberUtils.ToDoubleString("1.234,5", german));
			Assert.Null(NumberUtils.ToDoubleString("-", german));

			NumberFormatInfo us = new CultureInfo("en-US").NumberFormat;
			// Group separators are dropped from valid currency text, while "1.255" and "1,,2" are
			// expected to be refused with null.
			Assert.Equal("1234567.25", CurrencyUtils.ToCurrencyString("1,234,567.25", us));
			Assert.Null(CurrencyUtils.ToCurrencyString("1.255", us));
			Assert.Null(CurrencyUtils.ToCurrencyString("1,,2", us));
		}

		[Fact]
		public void DatesFollowTheElementOrder()
		{
			Assert.Equal(new DateTime(2024, 2, 29), DateUtils.ToDateTime("2024/02/29", "ymd"));
			Assert.Equal(new DateTime(2024, 3, 5), DateUtils.ToDateTime("05.03.2024", "dmy"));
			// 2023 isn't a leap year, so February 29 gives null, and text with mixed separators
			// gives null too.
			Assert.Null(DateUtils.ToDateTime("2023/02/29", "ymd"));
			Assert.Null(DateUtils.ToDateTime("2024/02-29", "ymd"));
			Assert.True(DateUtils.IsInStandardDateFormat("2024-2-29"));
			Assert.False(DateUtils.IsInStandardDateFormat("Feb 29, 2024"));

			using (new CultureScope("en-US"))
			{
				Assert.Equal("mdy", DateUtils.GetDateElementOrder());
			}
			using (new CultureScope("ja-JP"))
			{
				Assert.Equal("ymd", DateUtils.GetDateElementOrder());
			}
		}

		[Fact]
		public void StringRules()
		{
			Assert.Equal("A", StringUtils.ToAlphabet(1));
			Assert.Equal("Z", StringUtils.ToAlphabet(26));
			Assert.Equal("AA", StringUtils.ToAlphabet(27));
			// The trailing digits are incremented and keep their width, gaining a digit on carry
			// (999 to 1000), and text without digits gets 1 appended.
			Assert.Equal("LOT010", StringUtils.IncrementString("LOT009"));
			Assert.Equal("LOT1000", StringUtils.IncrementString("LOT999"));
			Assert.Equal("Unit1", StringUtils.IncrementString("Unit"));
			Assert.True(StringUtils.HasExclusionCharacter("\\/:;*?", "a/b"));
			// The ideographic space U+3000 is expected to count as an excluded character even
			// though it isn't in the given list.
			Assert.True(StringUtils.HasExclusionCharacter("\\/:;*?", "a\u3000b"));
			Assert.False(StringUtils.HasExclusionCharacter("\\/:;*?", "a_b"));
			Assert.False(StringUtils.HasText(" \t"));
		}

		[Fact]
		public void RoundingRules()
		{
			// RoundJis rounds a half to the even digit (2.25 to 2.2, 2.35 to 2.4), while RoundDown
			// drops digits toward zero, so -1.9 gives -1.
			Assert.Equal(2.2, NumberUtils.RoundJis(2.25, 1));
			Assert.Equal(2.4, NumberUtils.RoundJis(2.35, 1));
			Assert.Equal(0.29, NumberUtils.RoundDown(0.299, 2));
			Assert.Equal(-1.0, NumberUtils.RoundDown(-1.9, 0));
			Assert.Equal(255, NumberUtils.HexStringToInteger("FF"));
			Assert.False(NumberUtils.IsHexString("FG"));
		}

		/// <summary>
		/// Nested internal type that lets ReflectionUtils construct a non-public type from an
		/// assembly name and a full type name, passing constructor arguments.
		/// </summary>
		internal class Hidden
		{
			public Hidden(string name)
			{
				Name = name;
			}

			public string Name { get; set; }

			public int Level { get; set; }

			public DayOfWeek Day { get; set; }
		}

		[Fact]
		public void ReflectionReachesInternalTypesAndConvertsValues()
		{
			string assembly = typeof(UtilTests).Assembly.GetName().Name;
			var hidden = (Hidden)ReflectionUtils.CreateInstance(assembly, typeof(Hidden).FullName, new object[] { "x" });
			Assert.Equal("x", hidden.Name);
			// An unknown assembly or an unknown type is expected to give null rather than an
			// exception.
			Assert.Null(ReflectionUtils.CreateInstance("No.Such.Assembly", "No.Such.Type", null));
			Assert.Null(ReflectionUtils.CreateInstance(assembly, "No.Such.Type"));

			ReflectionUtils.SetPropertyValue("Level", hidden, "7");
			// The property name is matched without regard to case ("day"), and the string values
			// are converted to the property type: an int and an enum member here.
			ReflectionUtils.SetPropertyValue("day", hidden, "Friday");
			Assert.Equal(7, ReflectionUtils.GetPropertyValue("Level", hidden));
			Assert.Equal(DayOfWeek.Friday, hidden.Day);

			// IsInherited is true for the named type itself and for its subclasses, and false for
			// a base class of the named type.
			Assert.True(ReflectionUtils.IsInherited(typeof(ArgumentNullException), "System.ArgumentException"));
			Assert.True(ReflectionUtils.IsInherited(typeof(ArgumentException), "System.ArgumentException"));
			Assert.False(ReflectionUtils.IsInherited(typeof(ArgumentException), "System.ArgumentNullException"));
		}
	}
}
