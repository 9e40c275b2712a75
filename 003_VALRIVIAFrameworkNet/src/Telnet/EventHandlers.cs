namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// Represents the method that handles a Telnet command received from the server.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The command, its option code and sub-option.</param>
	public delegate void CommandEventHandler(object sender, CommandEventArgs e);

	/// <summary>
	/// Represents the method that handles a change of a client or server option.
	/// </summary>
	/// <param name="sender">The source of the event.</param>
	/// <param name="e">The option that changed.</param>
	public delegate void OptionEventHandler(object sender, OptionEventArgs e);
}
