namespace VALRIVIA.Framework.Net.Mail
{
	/// <summary>
	/// Priority of a message, with the values of the X-Priority header.
	/// </summary>
	public enum MessagePriority
	{
		/// <summary>High priority.</summary>
		High = 1,
		/// <summary>Normal priority.</summary>
		Normal = 3,
		/// <summary>Low priority.</summary>
		Low = 5,
	}
}
