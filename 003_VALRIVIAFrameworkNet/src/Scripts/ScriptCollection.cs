#region Using Directives

using System.Xml.Serialization;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// Designates ScriptEntity Collection Class.
  /// </summary>
  [XmlInclude(typeof(ScriptEntity))]
  public class ScriptCollection:VALRIVIA.Framework.Collections.GenericCollection<ScriptEntity>
  {
    #region Constructors

    /// <summary>
    /// Initializes a new instance of <see cref="ScriptCollection" /> class.
    /// </summary>
    public ScriptCollection()
    {
    }

    #endregion Constructors
  }
}
