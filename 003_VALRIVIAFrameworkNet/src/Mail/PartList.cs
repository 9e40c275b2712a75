/*
 * ArrayList subclass that adds only a parameterless constructor and stores untyped items.
 */
using System.Collections;

namespace VALRIVIA.Framework.Net.Mail
{
	public class PartList : ArrayList
	{
		public PartList()
		{
		}
	}
}
