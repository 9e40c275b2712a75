namespace VALRIVIA.Framework.Net.WhoIs
{
	/// <summary>
	/// Represents the method that handles the end of an asynchronous whois lookup.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The IAsyncResult to pass to EndLookup.</param>
	public delegate void LookupCompletedEventHandler(object sender, LookupCompletedEventArgs e);
}
