namespace VALRIVIA.Framework.Net.InternetTime
{
	/// <summary>
	/// Represents the method that handles the end of an asynchronous time request.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The IAsyncResult to pass to EndGetTime.</param>
	public delegate void GetTimeCompletedEventHandler(object sender, GetTimeCompletedEventArgs e);
}
