#region Using Directives

using System;
using System.Net;
using System.Net.NetworkInformation;

using NetworkInformation=System.Net.NetworkInformation;

using PlatformID=System.PlatformID;

using Environment=System.Environment;
using Text=System.Text;

using EndPoint=System.Net.EndPoint;
using IPEndPoint=System.Net.IPEndPoint;
using Socket=System.Net.Sockets.Socket;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Sockets
{
  /// <summary>
  /// Ping Class.
  /// </summary>
  public class Ping
  {
    #region Default Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="Ping" /> class.
    /// </summary>
    public Ping()
    {
    }

    #endregion Default Constructors

    #region Attributes and Properties

    #region Local Attributes

    private PingType _pingType;
    private int _timeout=3000;

    #endregion Local Attributes

    #region Public Properties

    /// <summary>
    /// PingType Representative Property.
    /// </summary>
    public PingType PingType
    {
      get { return _pingType; }
      set { _pingType=value; }
    }
    /// <summary>
    /// Timeout Representative Property.
    /// </summary>
    public int Timeout
    {
      get { return _timeout; }
      set { _timeout=value; }
    }

    #endregion Public Properties

    #endregion Attributes and Properties





    #region Public Methods

    /// <summary>
    /// Send a ICMP Packet.
    /// </summary>
    /// <param name="remoteHost">
    /// The <see cref="String" /> that represent the remote host name or IPAddress.
    /// </param>
    /// <returns>
    /// An <see cref="EchoResult" /> values that represent the ping send result.
    /// </returns>
    public EchoResult Send(string remoteHost)
    {
      PlatformID id=Environment.OSVersion.Platform;
      int majorVersion=Environment.OSVersion.Version.Major;

      // Windows NT version 6 and later use the framework Ping; older systems build a raw ICMP
      // socket, which needs administrative rights.
      if(id==PlatformID.Win32NT && majorVersion>5)
      {
        NetworkInformation.Ping sender=new NetworkInformation.Ping();
        // Uses the framework's own timeout, not the Timeout property. On failure reply.Address may
        // be null, making ToString throw.
        PingReply reply=sender.Send(remoteHost);

        return new EchoResult(
          String.Empty,
          reply.Address.ToString(),
          reply.Options!=null ? reply.Options.Ttl : 0,
          0,
          Convert.ToInt32(reply.RoundtripTime),
          reply.Buffer,
          reply.Status);
      }

      IPAddress address=null;

      try
      {
        if(!IPAddress.TryParse(remoteHost,out address))
        {
          // Takes the first resolved IPv4 address, since the socket below is IPv4-only, or the
          // first address when there is none.
          address=VALRIVIA.Framework.Util.NetworkUtils.GetHostAddress(remoteHost);
        }
      }
      catch(Exception)
      {
        return new EchoResult(
          String.Empty,
          remoteHost,
          0,
          0,
          0,
          null,
          IPStatus.DestinationHostUnreachable);
      }

      Icmp icmp=new Icmp();
      icmp.Type=Convert.ToByte(IcmpType.EchoRequest);
      icmp.Code=0;
      icmp.CheckSum=0;
      icmp.ID=0x2D;
      icmp.SequenceNumber=0;
      icmp.EchoData=System.Text.Encoding.ASCII.GetBytes(String.Empty.PadLeft(32,'#'));

      // 8 header bytes plus 32 data bytes.
      int packetSize=8+32;

      if(icmp.PacketSize!=packetSize)
      {
        return new EchoResult(
          String.Empty,
          remoteHost,
          0,
          0,
          0,
          null,
          IPStatus.BadHeader);
      }

      // The checksum is computed while the field is 0, then stored, as ICMP requires.
      icmp.CheckSum=icmp.GetCheckSum();

      if(icmp.PacketSize!=packetSize)
      {
        return new EchoResult(
          String.Empty,
          remoteHost,
          0,
          0,
          0,
          null,
          IPStatus.BadHeader);
      }

      byte[] buffer=icmp.ToByteArray();
      int tickCount=Environment.TickCount;
      EndPoint server=new IPEndPoint(address,0);
      Socket sock=new Socket(System.Net.Sockets.AddressFamily.InterNetwork,System.Net.Sockets.SocketType.Raw,System.Net.Sockets.ProtocolType.Icmp);
      // The timeout applies to ReceiveFrom, and the loop below returns TimedOut when it expires.
      sock.ReceiveTimeout=_timeout;
      int responseBytes=-1;

      try
      {
        responseBytes=sock.SendTo(buffer,packetSize,System.Net.Sockets.SocketFlags.None,server);
      }
      catch(Exception)
      {
        return new EchoResult(
          String.Empty,
          remoteHost,
          0,
          0,
          0,
          null,
          IPStatus.DestinationHostUnreachable);
      }

      if(responseBytes<0)
      {
        return new EchoResult(
          String.Empty,
          remoteHost,
          0,
          0,
          0,
          null,
          IPStatus.TimedOut);
      }

      responseBytes=0;

      byte[] response=new byte[256];
      bool isReceive=false;
      EndPoint from=new IPEndPoint(IPAddress.Any,0);
      Ipv4Header ip4Header=null;
      int responseTime=0;

      // The raw socket also delivers other ICMP packets (unreachables, this request itself on the
      // loopback, other programs' echoes); only the echo reply to this request ends the loop.
      while(!isReceive)
      {
        try
        {
          responseBytes=sock.ReceiveFrom(response,response.Length,System.Net.Sockets.SocketFlags.None,ref from);
        }
        catch
        {
          // Returns early without closing the socket.
          return new EchoResult(
            String.Empty,
            remoteHost,
            0,
            0,
            0,
            null,
            IPStatus.TimedOut);
        }

        if(responseBytes<0)
        {
          return new EchoResult(
            String.Empty,
            remoteHost,
            0,
            0,
            0,
            null,
            IPStatus.TimedOut);
        }
        if(responseBytes>0)
        {
          // TickCount is in milliseconds and wraps about every 49.7 days.
          responseTime=Environment.TickCount-tickCount;

          // Another packet: read on for what is left of the timeout, whose end returns TimedOut above.
          int ihl=(response[0]&0x0F)*4;
          if(response[ihl]!=0 || BitConverter.ToUInt16(response,ihl+4)!=icmp.ID || BitConverter.ToUInt16(response,ihl+6)!=icmp.SequenceNumber)
          {
            sock.ReceiveTimeout=Math.Max(1,_timeout-responseTime);
            continue;
          }

          byte[] ip4Buffer=new byte[20];
          Array.Copy(response,ip4Buffer,ip4Buffer.Length);

          ip4Header=new Ipv4Header(ip4Buffer);
          isReceive=true;
        }
      }

      sock.Close();

      // Reports the data that was sent, not the data that came back.
      return new EchoResult(
        String.Empty,
        address.ToString(),
        ip4Header.TTL,
        icmp.SequenceNumber,
        responseTime,
        icmp.EchoData,
        IPStatus.Success);
    }

    #endregion Public Methods
  }
}
