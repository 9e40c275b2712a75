namespace VALRIVIA.Framework.Net.Icmp
{
	/// <summary>
	/// ICMP message types, with the values of the type byte (RFC 792).
	/// </summary>
	public enum MessageTypes : byte
	{
		EchoReply = 0,
		DestinationUnreachable = 3,
		SourceQuench = 4,
		Redirect = 5,
		Echo = 8,
		TimeExceeded = 11,
		ParameterProblem = 12,
		Timestamp = 13,
		TimestampReply = 14,
		InformationRequest = 15,
		InformationReply = 16,
	}
}
