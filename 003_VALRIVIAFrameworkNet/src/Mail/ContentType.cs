namespace VALRIVIA.Framework.Net.Mail
{
	/// <summary>
	/// MIME content type of an attachment.
	/// </summary>
	public enum ContentType
	{
		/// <summary>No type given.</summary>
		None = 0,
	}
}
