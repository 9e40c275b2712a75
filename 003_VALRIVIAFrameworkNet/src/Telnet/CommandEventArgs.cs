/*
 * Carries a received command, its option code and sub-option bytes for command events; only code
 * in the same assembly can build one, and nothing changes it afterwards.
 */
using System;
using System.Net.Sockets;


namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// Represents the methods that handle the CommandReceived event.
	/// </summary>
	public class CommandEventArgs : EventArgs
	{
		private Command _command;

		public Command Command
		{
			get
			{
				return this._command;
			}
		}

		private OptionCode _optionCode;

		public OptionCode OptionCode
		{
			get
			{
				return this._optionCode;
			}
		}

		private byte[] _subOption;

		/// <summary>
		/// Returns the stored array itself, so a handler that alters its bytes alters what later
		/// handlers see.
		/// </summary>
		public byte[] SubOption
		{
			get
			{
				return this._subOption;
			}
		}

		internal CommandEventArgs(Command command, OptionCode optionCode, byte[] subOption)
		{
			this._command = command;
			this._optionCode = optionCode;
			this._subOption = subOption;
		}
	}
}
