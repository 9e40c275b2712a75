/*
 * Checks the four globalization formatters under a fixed en-US culture, so the separators,
 * currency symbols and date order in the expected strings don't depend on the machine running the
 * tests. Each test builds one formatter and checks results for native values and for text. It then
 * changes FormatPattern on the same instance and checks again.
 */
using System;
using VALRIVIA.Framework.Globalization.Formatter;
using Xunit;

namespace VALRIVIA.Tests.Framework
{
	public class FormatterTests
	{
		[Fact]
		public void NumericFormatterFormatsNumbersAndNumericText()
		{
			using (new CultureScope("en-US"))
			{
				var formatter = new NumericFormatter();
				Assert.Equal("1,234.5", formatter.Format(1234.5));
				Assert.Equal("1,234.5", formatter.Format("1234.50"));
				// Text that doesn't parse as a number is expected back unchanged, while
				// whitespace-only text is expected to come back empty.
				Assert.Equal("12a", formatter.Format("12a"));
				Assert.Equal(string.Empty, formatter.Format(" "));

				formatter.FormatPattern = "0.00";
				Assert.Equal("0.00", formatter.Format(0d));
			}
		}

		[Fact]
		public void CurrencyFormatterUsesTheCultureCurrency()
		{
			using (new CultureScope("en-US"))
			{
				var formatter = new CurrencyFormatter();
				Assert.Equal("$1,234.50", formatter.Format(1234.5));
				// "$1,000" is read as currency text and written again with the culture's two
				// decimals.
				Assert.Equal("$1,000.00", formatter.Format("$1,000"));
			}
		}

		[Fact]
		public void DateTimeFormatterFormatsDatesAndDateText()
		{
			using (new CultureScope("en-US"))
			{
				var formatter = new DateTimeFormatter();
				Assert.Equal("3/5/2024", formatter.Format(new DateTime(2024, 3, 5)));

				formatter.FormatPattern = "yyyy/MM/dd";
				// Date text is parsed under en-US and written again in the new pattern; "soon"
				// doesn't parse, so it comes back as it was.
				Assert.Equal("2024/03/05", formatter.Format("March 5, 2024"));
				Assert.Equal("soon", formatter.Format("soon"));
			}
		}

		[Fact]
		public void CustomFormatterShowsTheValueUnlessGivenAPattern()
		{
			using (new CultureScope("en-US"))
			{
				var formatter = new CustomFormatter { FormatPattern = "" };
				Assert.Equal("1234.5", formatter.Format(1234.5));
				Assert.Equal("abc", formatter.Format("abc"));
				Assert.Equal(string.Empty, formatter.Format(null));

				formatter.FormatPattern = "{0} kg";
				Assert.Equal("12 kg", formatter.Format("12"));

				formatter.FormatPattern = "#,##0";
				// With a numeric pattern, "1234.5" is rounded and grouped to 1,235, while
				// non-numeric text passes through unchanged.
				Assert.Equal("1,235", formatter.Format("1234.5"));
				Assert.Equal("abc", formatter.Format("abc"));
			}
		}
	}
}
