#region Using Directives

using System.Net.NetworkInformation;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Sockets
{
  /// <summary>
  /// EchoResult Class.
  /// </summary>
  public class EchoResult
  {
    #region Attributes and Properties

    #region Local Attributes

    /// <summary>
    /// Carries the outcome of one echo request; on failure only RemoteAddress and Status are set
    /// and Data is null.
    /// </summary>
    private byte[] _data;
    private string _remoteAddress;
    /// <summary>
    /// Round-trip time in milliseconds.
    /// </summary>
    private int _responseTime;
    /// <summary>
    /// Always 0 for results from the system Ping path.
    /// </summary>
    private int _sequence;
    private IPStatus _status;
    /// <summary>
    /// Always String.Empty in the results built by Ping.Send.
    /// </summary>
    private string _targetAddress;
    private int _ttl;

    #endregion Local Attributes

    #region Public Properties

    /// <summary>
    /// Data Representative Property.
    /// </summary>
    public byte[] Data
    {
      get { return _data; }
    }
    /// <summary>
    /// RemoteAddress Representative Property.
    /// </summary>
    public string RemoteAddress
    {
      get { return _remoteAddress; }
    }
    /// <summary>
    /// ResponseTime Representative Property.
    /// </summary>
    public int ResponseTime
    {
      get { return _responseTime; }
    }
    /// <summary>
    /// Sequence Representative Property.
    /// </summary>
    public int Sequence
    {
      get { return _sequence; }
    }
    /// <summary>
    /// Status Representative Property.
    /// </summary>
    public IPStatus Status
    {
      get { return _status; }
    }
    /// <summary>
    /// TargetAddress Representative Property.
    /// </summary>
    public string TargetAddress
    {
      get { return _targetAddress; }
    }
    /// <summary>
    /// TTL Representative Property.
    /// </summary>
    public int TTL
    {
      get { return _ttl; }
    }

    #endregion Property

    #endregion Attributes and Properties





    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="EchoResult" /> class.
    /// </summary>
    /// <param name="targetAddress">
    /// The <see cref="String" /> that represent the TargetAddress.
    /// </param>
    /// <param name="remoteAddress">
    /// The <see cref="String" /> that represent the RemoteAddress.
    /// </param>
    /// <param name="ttl">
    /// The <see cref="Icmp" /> packet TTL.
    /// </param>
    /// <param name="sequence">
    /// The <see cref="Icmp" /> packet sequence.
    /// </param>
    /// <param name="responseTime">
    /// The <see cref="Icmp" /> packet responseTime.
    /// </param>
    /// <param name="data">
    /// The <see cref="Icmp" /> packet is "Echo Data" value.
    /// </param>
    /// <param name="status">
    /// The <see cref="IPStatus" /> value.
    /// </param>
    internal EchoResult(string targetAddress,string remoteAddress,int ttl,int sequence,int responseTime,byte[] data,IPStatus status)
    {
      _targetAddress=targetAddress;
      _remoteAddress=remoteAddress;
      _ttl=ttl;
      _sequence=sequence;
      _responseTime=responseTime;
      _data=data;
      _status=status;
    }

    #endregion Constructors
  }
}
