#region Using Directives

using System.Xml.Serialization;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// ScriptEntity Class.
  /// </summary>
  public class ScriptEntity
  {
    #region Attributes and Property

    #region Local Attributes

    private string _identifier;
    private ActionCollection _actionCollection;

    #endregion Local Attributes

    #region Public Property

    /// <summary>
    /// Identifier Representative Property.
    /// </summary>
    public string Identifier
    {
      get { return _identifier; }
      set { _identifier=value; }
    }
    /// <summary>
    /// ActionCollection Representative Property.
    /// </summary>
    [XmlArrayItem(typeof(ActionEntity))]
    public ActionCollection ActionCollection
    {
      // Read-only and created in the constructor, so XmlSerializer fills the existing collection
      // and never replaces it.
      get { return _actionCollection; }
    }

    #endregion Public Property

    #endregion Attributes and Property





    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="ScriptEntity" /> class.
    /// </summary>
    public ScriptEntity()
    {
      _actionCollection=new ActionCollection();
    }

    #endregion Constructors
  }
}
