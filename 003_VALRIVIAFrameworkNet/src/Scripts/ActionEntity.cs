#region Using Directives

using System;
using System.ComponentModel;
using System.Xml.Serialization;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// ActionEntity Class.
  /// </summary>
  public class ActionEntity:AbstractEntity
  {
    #region Attributes and Perperties

    #region Local Attributes

    /// <summary>
    /// Every property with a DefaultValue equal to its current value is left out of the XML by
    /// XmlSerializer.
    /// </summary>
    private string _identifier;
    private Block _block;
    private Service _service;
    private string _request;
    private string _response;
    private int _retry;
    private bool _ignoreException;
    private string _exceptionMessage;
    private string _progress;

    #endregion Local Attributes

    #region Public Property

    /// <summary>
    /// Identifier Representative Property.
    /// </summary>
    [DefaultValue(null)]
    public string Identifier
    {
      get { return _identifier; }
      set { _identifier=value; }
    }
    /// <summary>
    /// Block Representative Property.
    /// </summary>
    [DefaultValue(Block.None)]
    public Block Block
    {
      get { return _block; }
      set { _block=value; }
    }
    /// <summary>
    /// Service Representative Property.
    /// </summary>
    [DefaultValue(Service.None)]
    public Service Service
    {
      get { return _service; }
      set { _service=value; }
    }
    /// <summary>
    /// Request Representative Property.
    /// </summary>
    [DefaultValue(null)]
    public string Request
    {
      get { return _request; }
      set { _request=value; }
    }
    /// <summary>
    /// Response Representative Property.
    /// </summary>
    [DefaultValue(null)]
    public string Response
    {
      get { return _response; }
      set { _response=value; }
    }
    /// <summary>
    /// Retry Representative Property.
    /// </summary>
    [DefaultValue(0)]
    public int Retry
    {
      get { return _retry; }
      set { _retry=value; }
    }
    /// <summary>
    /// IgnoreException Representative Property.
    /// </summary>
    [DefaultValue(false)]
    public bool IgnoreException
    {
      get { return _ignoreException; }
      set { _ignoreException=value; }
    }
    /// <summary>
    /// ExceptionMessage Representative Property.
    /// </summary>
    public string ExceptionMessage
    {
      // Has no DefaultValue, so it is always serialized, even when null.
      get { return _exceptionMessage; }
      set { _exceptionMessage=value; }
    }
    /// <summary>
    /// Progress Representative Property.
    /// </summary>
    [DefaultValue(null)]
    public string Progress
    {
      get { return _progress; }
      set { _progress=value; }
    }

    #endregion Public Property

    #endregion Attributes and Perperties








    #region Public Methods

    /// <summary>
    /// Create a clone of <see cref="ActionEntity" />.
    /// </summary>
    /// <returns>
    /// An <see cref="ActionEntity" /> value.
    /// </returns>
    public ActionEntity Clone()
    {
      // Shallow copy: reference-type members are shared with the source.
      return (ActionEntity)base.ShallowClone();
    }

    #endregion Public Methods
  }
}
