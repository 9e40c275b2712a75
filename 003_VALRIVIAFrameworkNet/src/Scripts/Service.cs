namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// The service an action of a script uses.
  /// </summary>
  public enum Service
  {
    /// <summary>
    /// No service given.
    /// </summary>
    None=0,
    /// <summary>
    /// An action that talks to no device.
    /// </summary>
    NoService,
    /// <summary>
    /// An ICMP echo to the device.
    /// </summary>
    Ping,
    /// <summary>
    /// An FTP command.
    /// </summary>
    Ftp,
    /// <summary>
    /// A Telnet command.
    /// </summary>
    Telnet,
    /// <summary>
    /// A check of the device on the network.
    /// </summary>
    NetworkObject,
    /// <summary>
    /// A login to the device.
    /// </summary>
    Login,
    /// <summary>
    /// A local process.
    /// </summary>
    Process,
    /// <summary>
    /// A custom handler.
    /// </summary>
    Custom,
    /// <summary>
    /// Data handed on to the next action.
    /// </summary>
    Data,
    /// <summary>
    /// A script step.
    /// </summary>
    Script,
    /// <summary>
    /// A delete on the device.
    /// </summary>
    Delete,
    /// <summary>
    /// A blanked action that does nothing.
    /// </summary>
    Nothing,
  }
}
