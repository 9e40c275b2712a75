#region Using Directives

using System.Xml.Serialization;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// Designates ActionEntity Collection Class.
  /// </summary>
  [XmlInclude(typeof(ActionEntity))]
  public class ActionCollection:VALRIVIA.Framework.Collections.GenericCollection<ActionEntity>
  {
    #region Constructors

    /// <summary>
    /// Initializes a new instance of <see cref="ActionCollection" /> class.
    /// </summary>
    public ActionCollection()
    {
    }

    #endregion Constructors
  }
}
