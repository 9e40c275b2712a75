/*
 * Public class with only an empty parameterless constructor and no state.
 */
namespace VALRIVIA.Framework.Net.Mail
{
	public class Pop
	{
		public Pop()
		{
		}
	}
}
