namespace VALRIVIA.Framework.Net.Ftp
{
	using System;
	using System.Text;

	/// <summary>
	/// One command line to send to an FTP server.
	/// </summary>
	public class FtpRequest
	{
		private FtpCommand _command;
		private string _verb;
		private string _modifier;
		private Encoding _encoding;

		/// <summary>
		/// Gets the command.
		/// </summary>
		public FtpCommand Command
		{
			get { return _command; }
		}

		/// <summary>
		/// Gets whether the command needs a logged-in session; only USER, PASS and QUIT do not.
		/// </summary>
		public bool RequireAuthentication
		{
			get { return _command != FtpCommand.User && _command != FtpCommand.Password && _command != FtpCommand.Quit; }
		}

		/// <summary>
		/// Gets whether the command moves data over a data connection.
		/// </summary>
		internal bool UsesDataConnection
		{
			get { return _command == FtpCommand.List || _command == FtpCommand.NameList || _command == FtpCommand.Retrieve || _command == FtpCommand.Store; }
		}

		private FtpRequest(FtpCommand command, string verb, string modifier, Encoding encoding)
		{
			_command = command;
			_verb = verb;
			_modifier = modifier ?? string.Empty;
			_encoding = encoding ?? Encoding.Default;
		}

		/// <summary>
		/// Creates the request for a command and its argument.
		/// </summary>
		/// <param name="command">The command.</param>
		/// <param name="modifier">The argument, or an empty string for none.</param>
		/// <param name="encoding">The encoding of the command line on the wire.</param>
		public static FtpRequest Create(FtpCommand command, string modifier, Encoding encoding)
		{
			string verb;
			switch (command)
			{
				case FtpCommand.ChangeDirectory: verb = "CWD"; break;
				case FtpCommand.DeleteFile: verb = "DELE"; break;
				case FtpCommand.List: verb = "LIST"; break;
				case FtpCommand.NameList: verb = "NLST"; break;
				case FtpCommand.MakeDirectory: verb = "MKD"; break;
				case FtpCommand.RemoveDirectory: verb = "RMD"; break;
				case FtpCommand.System: verb = "SYST"; break;
				case FtpCommand.User: verb = "USER"; break;
				case FtpCommand.Password: verb = "PASS"; break;
				case FtpCommand.Quit: verb = "QUIT"; break;
				case FtpCommand.Type: verb = "TYPE"; break;
				case FtpCommand.Passive: verb = "PASV"; break;
				case FtpCommand.Retrieve: verb = "RETR"; break;
				case FtpCommand.Store: verb = "STOR"; break;
				default: throw new ArgumentOutOfRangeException("command");
			}
			return new FtpRequest(command, verb, modifier, encoding);
		}

		/// <summary>
		/// Gets the command line with its line end, in the request's encoding.
		/// </summary>
		internal byte[] GetBytes()
		{
			return _encoding.GetBytes(ToString() + "\r\n");
		}

		/// <summary>
		/// Returns the command line without its line end, for example "CWD /data".
		/// </summary>
		public override string ToString()
		{
			return _modifier.Length == 0 ? _verb : _verb + " " + _modifier;
		}
	}
}
