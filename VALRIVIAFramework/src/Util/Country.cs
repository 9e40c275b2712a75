using System;
using System.Globalization;

namespace VALRIVIA.Framework.Util
{
	/// <summary>
	/// アプリケーションの仕向地を表します。
	/// </summary>
	/// <remarks>
	/// The destination is the appSettings value "Country" ("Japan", "NorthAmerica", "Carrier" or
	/// "Other", case-insensitive). Without that setting it follows the region of the machine: JP
	/// gives Japan, US and CA give NorthAmerica, any other region gives Other.
	/// </remarks>
	public static class Country
	{
		/// <summary>日本向け</summary>
		public const string Japan = "Japan";

		/// <summary>北米向け</summary>
		public const string NorthAmerica = "NorthAmerica";

		/// <summary>キャリア向け</summary>
		public const string Carrier = "Carrier";

		/// <summary>その他の仕向地</summary>
		public const string Other = "Other";

		/// <summary>
		/// 現在の仕向地を取得します。
		/// </summary>
		/// <returns><see cref="Japan"/>、<see cref="NorthAmerica"/>、<see cref="Carrier"/> または <see cref="Other"/></returns>
		public static string Current
		{
			get
			{
				string setting = AppUtils.GetAppSetting("Country");
				if (StringUtils.HasText(setting))
				{
					foreach (string name in new[] { Japan, NorthAmerica, Carrier })
					{
						if (string.Equals(setting.Trim(), name, StringComparison.OrdinalIgnoreCase)) return name;
					}
					return Other;
				}

				switch (RegionInfo.CurrentRegion.TwoLetterISORegionName)
				{
					case "JP":
						return Japan;
					case "US":
					case "CA":
						return NorthAmerica;
					default:
						return Other;
				}
			}
		}

		/// <summary>
		/// 日本向けかどうかを取得します。
		/// </summary>
		public static bool IsJapan
		{
			get { return Current == Japan; }
		}

		/// <summary>
		/// 北米向けかどうかを取得します。
		/// </summary>
		public static bool IsNorthAmerica
		{
			get { return Current == NorthAmerica; }
		}

		/// <summary>
		/// キャリア向けかどうかを取得します。
		/// </summary>
		public static bool IsCarrier
		{
			get { return Current == Carrier; }
		}
	}
}
