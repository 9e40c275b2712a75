#region Using Directives

using System;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;

#endregion

namespace VALRIVIA.Framework.Net.Telnet
{
  /// <summary>
  /// TelnetStream.
  /// </summary>
  /// <remarks>
  /// TelnetStream class, inherits <see cref="PipeStream" />.
  /// </remarks>
  public class TelnetStream: PipeStream
  {
    #region Attributes and Properties

    #region Local Attributtes

    /// <summary>
    /// Options this side offers to perform; negotiated with WILL/WONT, and DO/DONT requests from
    /// the server are looked up here.
    /// </summary>
    private OptionCollection _clientOptions;
    /// <summary>
    /// Options the server is asked to perform; negotiated with DO/DONT, and WILL/WONT from the
    /// server are looked up here.
    /// </summary>
    private OptionCollection _serverOptions;
    private ISynchronizeInvoke _synchronizingObject;

    #endregion Local Attributtes

    #region Public Properties

    #region Module Specific

    /// <summary>
    /// Telnet Representative Property.
    /// </summary>
    public int Available
    {
      // Only reports pending bytes for TcpStream or SegmentedStream cores; any other core stream
      // yields 0 even when data is waiting.
      get
      {
        if(this.CoreStream is TcpStream)
        {
          return ((TcpStream) this.CoreStream).Available;
        }
        else if(this.CoreStream is SegmentedStream)
        {
          return ((SegmentedStream) this.CoreStream).Available;
        }
        else
        {
          return 0;
        }
      }
    }
    /// <summary>
    /// ClientOptions Representative Property.
    /// </summary>
    public OptionCollection ClientOptions
    {
      get { return _clientOptions; }
    }
    /// <summary>
    /// ServerOptions Representative Property.
    /// </summary>
    public OptionCollection ServerOptions
    {
      get { return _serverOptions; }
    }

    #endregion Module Specific

    #region Common

    /// <summary>
    /// SynchronizingObject Representative Property.
    /// </summary>
    public ISynchronizeInvoke SynchronizingObject
    {
      get { return _synchronizingObject; }
      set { _synchronizingObject = value; }
    }

    #endregion Common

    #endregion Public Properties

    #endregion Attributes and Properties









    #region Public Events





    /// <summary>
    /// ClientOptionChanged Representative Event.
    /// </summary>
    /// <remarks>
    /// Occurs when the ClientOption is changed.
    /// </remarks>
    public event OptionEventHandler ClientOptionChanged
    {
      add { _clientOptionChanged += value; }
      remove { _clientOptionChanged -= value; }
    }
    /// <summary>
    /// CommandReceived Representative Event.
    /// </summary>
    /// <remarks>
    /// Occurs when the server receives a telnet command.
    /// </remarks>
    public event CommandEventHandler CommandReceived
    {
      add { _commandReceived += value; }
      remove { _commandReceived -= value; }
    }
    /// <summary>
    /// ServerOptionChanged Representative Event.
    /// </summary>
    /// <remarks>
    /// Occurs when the ServerOption is changed.
    /// </remarks>
    public event OptionEventHandler ServerOptionChanged
    {
      add { _serverOptionChanged += value; }
      remove { _serverOptionChanged -= value; }
    }

    #endregion Public Events











    #region Local Attributtes

    private OptionEventHandler _clientOptionChanged;
    private CommandEventHandler _commandReceived;
    private OptionEventHandler _serverOptionChanged;
    /// <summary>
    /// True when the last byte scanned was a carriage return, so a NUL that follows it is dropped
    /// even across separate reads.
    /// </summary>
    private bool _isComplete;
    private bool _isRefresh;
    /// <summary>
    /// Cleared before CommandReceived fires and set by any SendOption or SendSubOption; if a
    /// handler replies itself, the automatic reply is skipped.
    /// </summary>
    private bool _isReplyOption;
    /// <summary>
    /// Raw bytes from the core stream; a trailing, unfinished IAC sequence is kept here for the
    /// next read.
    /// </summary>
    private byte[] _receiveBuffer;
    private int _receiveLength;
    /// <summary>
    /// Decoded payload with telnet sequences removed; bytes beyond what the caller asked for stay
    /// here for later reads.
    /// </summary>
    private byte[] _receiveByte;
    private int _receiveIndex;
    /// <summary>
    /// Window size sub-option: two 16-bit big-endian values, 80 columns and 24 rows.
    /// </summary>
    private byte[] _windowSize=new byte[]{ 0, 80, 0, 24 };
    private byte[] _terminalType=new byte[]{ 0, (byte)116, (byte)116, (byte)121 };
    /// <summary>
    /// A lone 255 (IAC) in outgoing data is doubled so the server reads it as a data byte and not
    /// as a command.
    /// </summary>
    private byte[] _originalSequence=new byte[]{ 255 };
    private byte[] _replacementSequence=new byte[]{ 255, 255 };
    private byte[] _delimiter=new byte[]{ 13 };

    #endregion Local Attributtes

    #region Constructors

    /// <overloads>
    /// Initializes a new instance of the <see cref="TelnetStream" /> class.
    /// </overloads>
    /// <summary>
    /// Initializes a new instance of the <see cref="TelnetStream" /> class.
    /// </summary>
    public TelnetStream()
      :this(null,Encoding.Default)
    {
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="TelnetStream" /> class.
    /// </summary>
    /// <param name="stream">
    /// A <see cref="Stream" /> between TCP server and TCP client.
    /// </param>
    /// <param name="encoding">
    /// An <see cref="Encoding" /> values that represent the Stream encoding.
    /// </param>
    public TelnetStream(Stream stream,Encoding encoding)
      :base(stream,encoding)
    {
      // Client offers SuppressGoAheads, WindowSize and TerminalType; the server is asked for
      // SuppressGoAheads and Echo. Refresh sends these on the first Read.
      _clientOptions=new OptionCollection();
      _serverOptions=new OptionCollection();
      _isComplete=false;
      _receiveBuffer=new byte[1024];
      _receiveByte=new byte[1024];
      _clientOptions.Add(new Option(OptionCode.SuppressGoAheads));
      _clientOptions.Add(new Option(OptionCode.WindowSize,_windowSize));
      _clientOptions.Add(new Option(OptionCode.TerminalType,_terminalType));
      _serverOptions.Add(new Option(OptionCode.SuppressGoAheads));
      _serverOptions.Add(new Option(OptionCode.Echo));
    }
   
    #endregion Constructors

    #region Public Methods

    #region Module Specific

    /// <summary>
    /// Closes the current stream and releases any resources (such as sockets and file handles) associated with the current stream.
    /// </summary>
    public override void Close()
    {
      // Clears the CR state so a reused stream does not drop a leading NUL.
      _isComplete=false;
      this.CoreStream.Close();
    }
    /// <summary>
    /// Reads a sequence of bytes from the current stream and advances the position within the stream by the number of bytes read.
    /// </summary>
    /// <param name="buffer">An array of bytes.</param>
    /// <param name="offset">The zero-based byte offset in <paramref name="buffer" /> at which to begin storing the data read from the current stream.</param>
    /// <param name="count">The maximum number of bytes to be read from the current stream.</param>
    /// <returns>The total number of bytes read into the <paramref name="buffer" />. This can be any number between 0 and the requested number of bytes of data. If the transmission has terminated, however, it may be zero or less than count.</returns>
    public override int Read(byte[] buffer,int offset,int count)
    {
      // Negotiation is sent lazily on the first Read; Reset clears the flag so the next Read
      // negotiates again.
      if(!_isRefresh)
      {
        _isRefresh=true;
        this.Refresh();
      }

      int escapeByte=-1;

      // Loops until at least one payload byte is decoded, so reads made up only of negotiation
      // never return 0 to the caller.
      while(_receiveIndex==0)
      {
        // Appends after any partial IAC sequence kept from the previous pass.
        int read=this.CoreStream.Read(_receiveBuffer,_receiveLength,_receiveBuffer.Length-_receiveLength);

        // Zero here means the core stream ended; a partial IAC sequence kept over can never be
        // finished then.
        if(read==0)
        {
          return 0;
        }

        _receiveLength+=read;

        int offsetBack=-1;

        // In non-binary mode the NUL in a CR NUL pair is removed in place; offsetBack is the write
        // cursor, so the buffer only shrinks.
        if(!this.ServerOptions.TransmitBinary)
        {
          for(int index=0; index<=_receiveLength-1; index++)
          {
            if(!_isComplete || _receiveBuffer[index]!=0)
            {
              offsetBack++;

              if(offsetBack!=index)
              {
                _receiveBuffer[offsetBack]=_receiveBuffer[index];
              }
            }

            _isComplete=(_receiveBuffer[index]==13);
          }

          _receiveLength=offsetBack+1;
        }

        // escapeByte holds the index of the last IAC; command bytes after it are either collected
        // or handed to RespondToOptions.
        for(int index=0; index<=_receiveLength-1; index++)
        {
          if(escapeByte!=-1)
          {
            if(index==escapeByte+1)
            {
              // IAC IAC is an escaped 255 data byte.
              if(_receiveBuffer[index]==255)
              {
                _receiveByte[_receiveIndex]=255;
                _receiveIndex++;
                escapeByte=-1;
              }
              else if(_receiveBuffer[index]>240 && _receiveBuffer[index]<250)
              {
                this.RespondToOptions(_receiveBuffer,escapeByte+1,1);
                escapeByte=-1;
              }
              else if(_receiveBuffer[index]<=240)
              {
                _receiveByte[_receiveIndex]=_receiveBuffer[index];
                _receiveIndex++;
                escapeByte=-1;
              }
              else
              {
                /* empty */
              }
            }
            else if(index==escapeByte+2 && _receiveBuffer[index-1]>250 && _receiveBuffer[index-1]<255)
            {
              this.RespondToOptions(_receiveBuffer,escapeByte+1,2);
              escapeByte=-1;
            }
            else if(_receiveBuffer[index]==240)
            {
              this.RespondToOptions(_receiveBuffer,escapeByte+1,index-escapeByte+1);
              escapeByte=-1;
            }
            else
            {
              /* empty */
            }
          }
          else if(_receiveBuffer[index]==255)
          {
            escapeByte=index;
          }
          else
          {
            _receiveByte[_receiveIndex]=_receiveBuffer[index];
            _receiveIndex++;
          }
        }

        // An IAC sequence cut off at the buffer end is moved to the front so the next read can
        // finish it; for example, an IAC at index 1020 of 1024 leaves 4 bytes at offset 0.
        if(escapeByte!=-1)
        {
          if(escapeByte!=0)
          {
            _receiveLength-=escapeByte;
            Array.Copy(_receiveBuffer,escapeByte,_receiveBuffer,0,_receiveLength);
            escapeByte=0;
          }
        }
        else
        {
          _receiveLength=0;
        }
      }

      // Any excess stays in _receiveByte, moved to the front for the next call.
      if(_receiveIndex>count)
      {
        Array.Copy(_receiveByte,0,buffer,offset,count);
        _receiveIndex-=count;
        Array.Copy(_receiveByte,count,_receiveByte,0,_receiveIndex);

        return count;
      }
      else
      {
        Array.Copy(_receiveByte,0,buffer,offset,_receiveIndex);

        int length=_receiveIndex;

        _receiveIndex=0;

        return length;
      }
    }

    #endregion Module Specific

    #region Telnet Specific

    /// <summary>
    /// Refresh the TelnetOption.
    /// </summary>
    /// <remarks>
    /// The method is called upon initialization only once.
    /// </remarks>
    public void Refresh()
    {
      // Only options still in RequestOn or RequestOff are announced; each one goes to Waiting so
      // the server's answer is taken as a reply and not as a new request.
      foreach(Option option in this.ClientOptions)
      {
        if(option.Code!=OptionCode.None)
        {
          OptionState state=option.State;

          switch(state)
          {
            case OptionState.RequestOff:
              option.SetState(OptionState.Waiting);
              this.SendOption(Command.Wont,option.Code);
              break;
            case OptionState.RequestOn:
              option.SetState(OptionState.Waiting);
              this.SendOption(Command.Will,option.Code);
              break;
          }
        }
      }

      foreach(Option option in this.ServerOptions)
      {
        if(option.Code!=OptionCode.None)
        {
          OptionState state=option.State;

          switch(state)
          {
            case OptionState.RequestOff:
              option.SetState(OptionState.Waiting);
              this.SendOption(Command.Dont,option.Code);
              break;
            case OptionState.RequestOn:
              option.SetState(OptionState.Waiting);
              this.SendOption(Command.Do,option.Code);
              break;
          }
        }
      }
    }
    /// <summary>
    /// Reset the TelnetOption Status.
    /// </summary>
    public void Reset()
    {
      _isRefresh=false;

      foreach(Option option in _clientOptions)
      {
        option.Reset();
      }

      foreach(Option option in _serverOptions)
      {
        option.Reset();
      }
    }
    /// <summary>
    /// Send a telnet command.
    /// </summary>
    /// <param name="command">A <see cref="Command" /> values that represent the telnet command.</param>
    /// <returns>
    /// A <see cref="Segment" /> between TelnetStream and TelnetServer.
    /// </returns>
    public Segment SendCommand(Command command)
    {
      // IAC followed by the command byte, written directly with no escaping.
      byte[] data=new byte[2]
      {
        255,
        Convert.ToByte(command)
      };
      this.CoreStream.Write(data,0,data.Length);
      return new Segment(data,0,data.Length,true,this.Encoding,SocketFlags.None);
    }
    /// <summary>
    /// Send a telnet option.
    /// </summary>
    /// <param name="command">A <see cref="Command" /> values that represent the telnet command.</param>
    /// <param name="code">A <see cref="OptionCode" /> values that represent the telne option.</param>
    /// <returns>
    /// A <see cref="Segment" /> between TelnetStream and TelnetServer.
    /// </returns>
    public Segment SendOption(Command command,OptionCode code)
    {
      // Marks that a reply was sent, which suppresses the automatic reply in RespondToOptions.
      _isReplyOption=true;

      byte[] data=new byte[3]
      {
        255,
        Convert.ToByte(command),
        Convert.ToByte(code)
      };
      this.CoreStream.Write(data,0,data.Length);
      return new Segment(data,0,data.Length,true,this.Encoding,SocketFlags.None);
    }
    /// <summary>
    /// Send a telnet sub-option.
    /// </summary>
    /// <param name="code">A <see cref="OptionCode" /> values that represent the telnet option.</param>
    /// <param name="subOption">An array of <see cref="Byte" /> that represent the telne sub-option.</param>
    /// <returns>
    /// A <see cref="Segment" /> between TelnetStream and TelnetServer.
    /// </returns>
    public Segment SendSubOption(OptionCode code,byte[] subOption)
    {
      _isReplyOption=true;

      // Framing is IAC SB code, the payload, then IAC SE, so 5 bytes are added. The payload is not
      // IAC-escaped.
      byte[] data=new byte[subOption.Length+5];
      data[0]=255;
      data[1]=250;
      data[2]=Convert.ToByte(code);
      Array.Copy(subOption,0,data,3,subOption.Length);
      data[subOption.Length+3]=255;
      data[subOption.Length+4]=240;
      this.CoreStream.Write(data,0,data.Length);
      return new Segment(data,0,data.Length,true,this.Encoding,SocketFlags.None);
    }
    /// <summary>
    /// Writes a sequence of bytes to the current stream.
    /// </summary>
    /// <param name="buffer">An array of bytes.</param>
    /// <param name="offset">The zero-based byte offset in <paramref name="buffer" /> at which to begin copying bytes to the current stream.</param>
    /// <param name="count">The number of bytes to be written to the current stream.</param>
    public override void Write(byte[] buffer,int offset,int count)
    {
      // First pass doubles every 255; the capacity is only a starting size, since MemoryStream
      // grows as needed.
      MemoryStream memory=new MemoryStream(buffer.Length+24);
      SegmentedStream stream=new SegmentedStream(memory);
      stream.Write(buffer,_originalSequence,_replacementSequence,offset,count);
      stream.Position=0;

      // In non-binary mode every CR becomes CR LF when an LF follows, otherwise CR NUL, as NVT
      // line endings require.
      if(!this.ClientOptions.TransmitBinary)
      {
        // Reads back Capacity bytes, which can be more than the bytes written; count is what was
        // actually returned.
        byte[] data=new byte[memory.Capacity];
        count=memory.Read(data,0,memory.Capacity);
        int length=count;
        offset=0;
        stream.Position=0;

        while(count>0)
        {
          // Assumed to copy up to the next delimiter and return true when a CR was consumed,
          // moving offset and count along.
          if(stream.Write(data,_delimiter,ref offset,ref count))
          {
            if(offset==length || data[offset]!=10)
            {
              stream.Write(new byte[2]{ 13, 0 });
            }
            else
            {
              stream.Write(new byte[2]{ 13, 10 });
              // The LF is consumed here so it is not written a second time.
              offset++;
              count--;
            }
          }
        }

        stream.Position=0;
      }

      // Writes the whole MemoryStream, whatever its position.
      memory.WriteTo(this.CoreStream);
    }

    #endregion Telnet Specific

    #endregion Public Methods








    #region Local Methods

    /// <summary>
    /// Respond to the telnet command and option.
    /// </summary>
    /// <param name="buffer">An array of <see cref="Byte" /> that receive the telnet command.</param>
    /// <param name="offset">The zero-based byte offset in <paramref name="buffer" /> at which to begin storing the data read from the telnet server.</param>
    /// <param name="count">The maximum number of bytes to be read from the telnet server.</param>
    private void RespondToOptions(byte[] buffer,int offset,int count)
    {
      // For commands other than SB, WILL, WONT, DO and DONT, code becomes None and no reply is
      // sent.
      Option option=null;
      OptionCode code=OptionCode.TransmitBinary;
      Command command=(Command)buffer[offset];
      byte[] subOption=null;

      switch(command)
      {
        case Command.SB:
          code=(OptionCode)buffer[offset+1];
          option=_clientOptions[code];

          int length=offset+2;
          // A sub-option ends at the first IAC or before the final SE byte, and never past the
          // buffer end.
          int limit=Math.Min(offset+count-1,buffer.Length);

          for(; length<limit && buffer[length]!=255; length++);

          subOption=new byte[length-offset-2];
          Array.Copy(buffer,offset+2,subOption,0,length-offset-2);
          break;
        case Command.Will:
          code=(OptionCode)buffer[offset+1];
          // WILL and WONT concern what the server performs, so they are looked up in the server
          // options; DO and DONT go to the client options.
          option=_serverOptions[code];
          break;
        case Command.Wont:
          code=(OptionCode)buffer[offset+1];
          option=_serverOptions[code];
          break;
        case Command.Do:
          code=(OptionCode)buffer[offset+1];
          option=_clientOptions[code];
          break;
        case Command.Dont:
          code=(OptionCode)buffer[offset+1];
          option=_clientOptions[code];
          break;
        default:
          code=OptionCode.None;
          break;
      }

      _isReplyOption=false;

      if(_commandReceived!=null)
      {
        if(_synchronizingObject==null)
        {
          _commandReceived(this,new CommandEventArgs(command,code,subOption));
        }
        else
        {
          _synchronizingObject.BeginInvoke(_commandReceived,new object[]{ this, new CommandEventArgs(command,code,subOption) });
        }
      }

      // A reply is sent only if no CommandReceived handler already replied.
      if(!_isReplyOption && code!=OptionCode.None)
      {
        // Unknown or disabled options are refused: WILL gets DONT and DO gets WONT.
        if(option==null || option.State==OptionState.Off)
        {
          if(command==Command.Will)
          {
            this.SendOption(Command.Dont,code);
          }
          else if(command==Command.Do)
          {
            this.SendOption(Command.Wont,code);
          }
          else
          {
            /* empty */
          }
        }
        else if(command!=Command.Dont && command!=Command.Wont)
        {
          // Waiting means this side asked first, so the server's agreement needs no reply;
          // WindowSize then sends its sub-option right away.
          if(option.State==OptionState.Waiting)
          {
            option.SetState(OptionState.On);

            if(command==Command.Will)
            {
              this.OnServerOptionChanged(new OptionEventArgs(option));
            }
            else
            {
              this.OnClientOptionChanged(new OptionEventArgs(option));
            }

            if(option.Code==OptionCode.WindowSize)
            {
              if(option.SubOption!=null)
              {
                this.SendSubOption(option.Code,option.SubOption);
              }
            }
          }
          else if(option.State==OptionState.Allow)
          {
            option.SetState(OptionState.On);

            if(command==Command.Will)
            {
              this.SendOption(Command.Do,code);
            }
            else if(command==Command.Do)
            {
              this.SendOption(Command.Will,code);
            }
            else
            {
              /* empty */
            }

            if(command==Command.Will)
            {
              this.OnServerOptionChanged(new OptionEventArgs(option));
            }
            else
            {
              this.OnClientOptionChanged(new OptionEventArgs(option));
            }
          }
          else if(option.State==OptionState.On &&
                  command==Command.SB)
          {
            if(option.SubOption!=null)
            {
              this.SendSubOption(option.Code,option.SubOption);
            }
          }
          else if(option.State==OptionState.On &&
                  (command==Command.Do ||
                  command==Command.Will))
          {
            /* empty */
          }
          else
          {
            // A WILL, DO or SB that fits no known state is treated as a protocol violation and
            // aborts the Read.
            throw new ProtocolViolationException();
          }
        }
        else
        {
          // Refusing an option that was on, or that this side wanted on, is acknowledged with the
          // matching negative.
          if(option.State==OptionState.On ||
             option.OriginalState==OptionState.RequestOn)
          {
            if(command==Command.Wont)
            {
              this.SendOption(Command.Dont,code);
            }
            else if(command==Command.Dont)
            {
              this.SendOption(Command.Wont,code);
            }
          }

          if(option.State==OptionState.On ||
             option.OriginalState==OptionState.RequestOff)
          {
            option.SetState(OptionState.Off);

            if(command==Command.Dont)
            {
              this.OnClientOptionChanged(new OptionEventArgs(option));
            }
            else if(command==Command.Wont)
            {
              this.OnServerOptionChanged(new OptionEventArgs(option));
            }
            else
            {
              /* empty */
            }
          }

          // The option always ends up Off after WONT or DONT, whatever happened before.
          option.SetState(OptionState.Off);
        }
      }
    }
    /// <summary>
    /// Raises the ServerOptionChanged event.
    /// </summary>
    /// <param name="e">An <see cref="OptionEventArgs" /> that contains the event data.</param>
    private void OnServerOptionChanged(OptionEventArgs e)
    {
      if(_serverOptionChanged!=null)
      {
        // With no SynchronizingObject, handlers run on the thread that is reading; otherwise they
        // are queued without waiting.
        if(_synchronizingObject==null)
        {
          _serverOptionChanged(this,e);
        }
        else
        {
          _synchronizingObject.BeginInvoke(_serverOptionChanged,new object[]{ this, e });
        }
      }
    }
    /// <summary>
    /// Raises the ClientOptionChanged event.
    /// </summary>
    /// <param name="e">An <see cref="OptionEventArgs" /> that contains the event data.</param>
    private void OnClientOptionChanged(OptionEventArgs e)
    {
      if(_clientOptionChanged!=null)
      {
        if(_synchronizingObject==null)
        {
          _clientOptionChanged(this,e);
        }
        else
        {
          _synchronizingObject.BeginInvoke(_clientOptionChanged,new object[]{ this, e });
        }
      }
    }

    #endregion Local Methods
  }
}
