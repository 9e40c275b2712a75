using System;


namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// Represents an option as defined by the Telnet protocol.
	/// </summary>
	public class Option
	{
		private OptionCode _code = OptionCode.None;

		/// <summary>
		/// Gets or sets the option code for the option.
		/// </summary>
		/// <value>One of the OptionCode values.</value>
		public OptionCode Code
		{
			get
			{
				return this._code;
			}

			set
			{
				this._code = value;
			}
		}

		private byte[] _subOption;

		/// <summary>
		/// Gets or sets the sub-option for the option.
		/// </summary>
		/// <value>The sub-option as defined by the specification for the option.</value>
		public byte[] SubOption
		{
			get
			{
				return this._subOption;
			}

			set
			{
				this._subOption = value;
			}
		}

		private OptionState _state = OptionState.RequestOn;
		private OptionState _originalState;

		/// <summary>
		/// Gets or sets the state for the option.
		/// </summary>
		/// <value>One of the OptionState values.</value>
		public OptionState State
		{
			get
			{
				return this._state;
			}

			set
			{
				// Requesting On or Allow when already On, or RequestOff when already Off, is
				// ignored so a settled option is not renegotiated.
				if (this._state == OptionState.On && (value == OptionState.RequestOn || value == OptionState.Allow) || (this._state == OptionState.Off && value == OptionState.RequestOff))
				{

				}
				else
				{
					// Only request states may be set from outside; On and Off are reached through
					// SetState during negotiation.
					if (value == OptionState.RequestOn || value == OptionState.RequestOff || value == OptionState.Allow)
					{
						this._state = value;
						// The requested state is kept as the original so Reset can return to it
						// after negotiation.
						this._originalState = value;
					}
					else
					{
						throw new InvalidOperationException("Option.State can only be set to OptionState.RequestOn and OptionState.RequestOff.");
					}
				}
			}
		}

		internal OptionState OriginalState
		{
			get
			{
				return this._originalState;
			}
		}

		/// <summary>
		/// Initializes a new instance of the Option class.
		/// </summary>
		public Option()
		{
			this._code = OptionCode.None;
			this._state = OptionState.Off;
			this._originalState = OptionState.Off;
		}

		/// <summary>
		/// Initializes a new instance of the Option class.
		/// </summary>
		/// <param name="code">The OptionCode of the Option to create.</param>
		public Option(OptionCode code)
		{
			this._code = code;
			this._originalState = OptionState.Off;
			// Goes through the State setter, so the requested state is validated and recorded as
			// the original.
			State = OptionState.RequestOn;
		}

		/// <summary>
		/// Initializes a new instance of the Option class.
		/// </summary>
		/// <param name="code">The OptionCode of the Option to create.</param>
		/// <param name="state">The OptionState of the Option to create.</param>
		public Option(OptionCode code, OptionState state)
		{
			this._code = code;
			this._originalState = OptionState.Off;
			// Assigned directly first so the setter's no-op check compares against the requested
			// state rather than the default.
			this._state = state;
			State = state;
		}

		/// <summary>
		/// Initializes a new instance of the Option class.
		/// </summary>
		/// <param name="code">The OptionCode of the Option to create.</param>
		/// <param name="subOption">The sub-option of the Option to create.</param>
		public Option(OptionCode code, byte[] subOption)
		{
			this._code = code;
			this._subOption = subOption;
			this._originalState = OptionState.Off;
			State = OptionState.RequestOn;
		}

		/// <summary>
		/// Initializes a new instance of the Option class.
		/// </summary>
		/// <param name="code">The OptionCode of the Option to create.</param>
		/// <param name="subOption">The sub-option of the Option to create.</param>
		/// <param name="state">The OptionState of the Option to create.</param>
		public Option(OptionCode code, byte[] subOption, OptionState state)
		{
			this._code = code;
			this._subOption = subOption;
			this._originalState = OptionState.Off;
			State = state;
		}

		/// <summary>
		/// Parses a received command starting at offset: byte 0 is the command and byte 1 the
		/// option code. For SB the remaining count - 2 bytes are the sub-option. Other commands
		/// leave the code at its default.
		/// </summary>
		public Option(byte[] buffer, int offset, int count)
		{
			this._state = OptionState.Off;

			switch ((Command)buffer[offset]) {
				case Command.Will:
				case Command.Wont:
				case Command.Do:
				case Command.Dont:
					this._code = (OptionCode)buffer[offset + 1];
					break;
				case Command.SB:
					this._code = (OptionCode)buffer[offset + 1];
					this._subOption = new byte[count - 2];
					Array.Copy(buffer, offset + 2, this._subOption, 0, count - 2);
					break;
			}
		}

		/// <summary>
		/// Reset the state of the Option to its initial state.
		/// </summary>
		public void Reset()
		{
			// A request to turn off resets to plain Off, since there is nothing left to request
			// once reset.
			if (this._originalState == OptionState.RequestOff) {
				this._originalState = OptionState.Off;
			}

			this._state = this._originalState;
		}

		/// <summary>
		/// Set the state of the Option, without changing the original state.
		/// </summary>
		/// <param name="state"></param>
		public void SetState(OptionState state)
		{
			this._state = state;
		}
	}
}
