#region Using Directives

using System;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Sockets
{
  /// <summary>
  /// Ipv4Header Class.
  /// </summary>
  public class Ipv4Header
  {
    #region Attributes and Properties

    #region Local Attributes

    private byte _version;
    /// <summary>
    /// Set from the low nibble of byte 0 and counted in 32-bit words, not bytes.
    /// </summary>
    private byte _headerLength;
    private byte _serviceType;
    private ushort _packetLength;
    private ushort _identifier;
    private byte _flag;
    private ushort _fragmentOffset;
    private byte _ttl;
    private byte _protocolNumber;
    private ushort _headerCheckSum;
    private uint _sourceAddress;
    private uint _destinationAddress;
    private byte[] _options;

    #endregion Local Attributes

    #region Public Properties

    /// <summary>
    /// Version Representative Property.
    /// </summary>
    public byte Version
    {
      get { return _version; }
      set { _version=value; }
    }
    /// <summary>
    /// HeaderLength Representative Property.
    /// </summary>
    public byte HeaderLength
    {
      get { return _headerLength; }
      set { _headerLength=value; }
    }
    /// <summary>
    /// ServiceType Representative Property.
    /// </summary>
    public byte ServiceType
    {
      get { return _serviceType; }
      set { _serviceType=value; }
    }
    /// <summary>
    /// PacketLength Representative Property.
    /// </summary>
    public ushort PacketLength
    {
      get { return _packetLength; }
      set { _packetLength=value; }
    }
    /// <summary>
    /// Identifier Representative Property.
    /// </summary>
    public ushort Identifier
    {
      get { return _identifier; }
      set { _identifier=value; }
    }
    /// <summary>
    /// Flag Representative Property.
    /// </summary>
    public byte Flag
    {
      get { return _flag; }
      set { _flag=value; }
    }
    /// <summary>
    /// FlagmentOffset Representative Property.
    /// </summary>
    public ushort FlagmentOffset
    {
      get { return _fragmentOffset; }
      set { _fragmentOffset=value; }
    }
    /// <summary>
    /// TTL Representative Property.
    /// </summary>
    public byte TTL
    {
      get { return _ttl; }
      set { _ttl=value; }
    }
    /// <summary>
    /// ProtocolNumber Representative Property.
    /// </summary>
    public byte ProtocolNumber
    {
      get { return _protocolNumber; }
      set { _protocolNumber=value; }
    }
    /// <summary>
    /// HeaderCheckSum Representative Property.
    /// </summary>
    public ushort HeaderCheckSum
    {
      get { return _headerCheckSum; }
      set { _headerCheckSum=value; }
    }
    /// <summary>
    /// SourceAddress Representative Property.
    /// </summary>
    public uint SourceAddress
    {
      get { return _sourceAddress; }
      set { _sourceAddress=value; }
    }
    /// <summary>
    /// DestinationAddress Representative Property.
    /// </summary>
    public uint DestinationAddress
    {
      get { return _destinationAddress; }
      set { _destinationAddress=value; }
    }
    /// <summary>
    /// Options Representative Property.
    /// </summary>
    public byte[] Options
    {
      get { return _options; }
      set { _options=value; }
    }

    #endregion Public Properties

    #endregion Attributes and Properties





    #region Constructor

    /// <summary>
    /// Initializes a new instance of the <see cref="Ipv4Header" /> class.
    /// </summary>
    public Ipv4Header()
    {
    }
    /// <summary>
    /// Initializes a new instance of the <see cref="Ipv4Header" /> class.
    /// </summary>
    /// <param name="buffer">
    /// An array of <see cref="Byte" />.
    /// </param>
    public Ipv4Header(byte[] buffer)
    {
      // A buffer shorter than 20 bytes leaves every field at zero, with no exception.
      if(buffer.Length<20)
      {
        return;
      }

      // The high nibble of the first byte is the version and the low nibble is the header length.
      _version=System.Convert.ToByte(buffer[0]/16);
      _headerLength=System.Convert.ToByte(buffer[0]%16);
      _serviceType=buffer[1];

      byte[] packetLength=new byte[2];
      // Reads bytes 2 and 3 in network order.
      Array.Copy(buffer,2,packetLength,0,packetLength.Length);
      _packetLength=(ushort)((packetLength[0]<<8)|packetLength[1]);

      byte[] identifier=new byte[2];
      Array.Copy(buffer,4,identifier,0,identifier.Length);
      _identifier=(ushort)((identifier[0]<<8)|identifier[1]);

      // Bytes 6 and 7 are turned into a binary string; the first 3 digits are the flags and the
      // remaining 13 are the fragment offset, both parsed as binary.
      string flag=System.Convert.ToString((buffer[6]<<8)|buffer[7],2);
      flag=flag.PadLeft(16,'0');
      _flag=System.Convert.ToByte(flag.Substring(0,3),2);
      _fragmentOffset=System.Convert.ToUInt16(flag.Substring(3),2);

      // The TTL at byte 8 is the only field Ping.Send reads from this header.
      _ttl=buffer[8];
      _protocolNumber=buffer[9];

      byte[] headerCheckSum=new byte[2];
      Array.Copy(buffer,10,headerCheckSum,0,headerCheckSum.Length);
      _headerCheckSum=System.BitConverter.ToUInt16(headerCheckSum,0);

      byte[] sourceAddress=new byte[4];
      Array.Copy(buffer,12,sourceAddress,0,sourceAddress.Length);
      // Addresses are read in host byte order; on little-endian hosts they differ from IPAddress's
      // network-order value.
      _sourceAddress=System.BitConverter.ToUInt32(sourceAddress,0);

      byte[] destinationAddress=new byte[4];
      Array.Copy(buffer,16,destinationAddress,0,destinationAddress.Length);
      _destinationAddress=System.BitConverter.ToUInt32(destinationAddress,0);

      if(buffer.Length>20)
      {
        Array.Resize(ref this._options,buffer.Length-20);
        Array.Copy(buffer,20,Options,0,_options.Length);
      }
    }

    #endregion Constructor
  }
}
