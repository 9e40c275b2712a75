namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// Marks the part of a script an action belongs to.
  /// </summary>
  public enum Block
  {
    /// <summary>
    /// An ordinary action.
    /// </summary>
    None=0,
    /// <summary>
    /// The first action of a restore block.
    /// </summary>
    Restore,
    /// <summary>
    /// An action of the closing block of a script.
    /// </summary>
    Footer,
  }
}
