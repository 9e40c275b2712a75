/*
 * True when every bit of flag is set in self, so a zero flag always matches. Enums of different
 * types throw.
 */
using System;
namespace Midarel.SFC.Extensions {
	public static class EnumExtensions {
		public static bool HasFlag(this Enum self, Enum flag) {
			if (self.GetType() != flag.GetType()) {
				throw new ArgumentException("flag の型が、現在のインスタンスの型と異なっています。");
			}
			ulong uself = Convert.ToUInt64(self);
			ulong uflag = Convert.ToUInt64(flag);

			return (uself & uflag) == uflag;
		}
	}
}
