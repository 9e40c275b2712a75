using System;


namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// Represents the methods that handle events from TelnetStream.
	/// </summary>
	public class OptionEventArgs : EventArgs
	{
		private Option _option;

		public Option Option
		{
			get
			{
				return this._option;
			}
		}

		internal OptionEventArgs(Option option)
		{
			this._option = option;
		}
	}
}
