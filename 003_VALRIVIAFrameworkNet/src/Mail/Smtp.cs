/*
 * Declares a public class with only an empty parameterless constructor.
 */
namespace VALRIVIA.Framework.Net.Mail
{
	public class Smtp
	{
		public Smtp()
		{
		}
	}
}
