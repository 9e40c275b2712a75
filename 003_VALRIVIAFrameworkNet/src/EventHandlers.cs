namespace VALRIVIA.Framework.Net
{
	/// <summary>
	/// Represents the method that handles a segment sent or received by a <see cref="Tcp"/> or a <see cref="SegmentedStream"/>.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The segment and the state attached to it.</param>
	public delegate void SegmentEventHandler(object sender, SegmentEventArgs e);

	/// <summary>
	/// Represents the method that handles the end of an asynchronous <see cref="Tcp"/> connect.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The state and exception of the connect.</param>
	public delegate void ConnectEventHandler(object sender, ExceptionEventArgs e);
}
