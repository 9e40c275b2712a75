#region Using Directives

using System;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// ScriptException Class.
  /// </summary>
  public class ScriptException:ApplicationException
  {
    #region Attributes and Property

    #region Local Attributes

    /// <summary>
    /// Can be null when the parameterless constructor is used.
    /// </summary>
    private ActionEntity _action;

    #endregion Local Attributes

    #region Public Property

    /// <summary>
    /// Action Representative Property.
    /// </summary>
    public ActionEntity Action
    {
      get { return _action; }
    }

    #endregion Public Property

    #endregion Attributes and Property





    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="ScriptException" /> class.
    /// </summary>
    public ScriptException()
      : base()
    {
    }
    /// <summary>
    /// Initializes a new instance of the <see cref="ScriptException" /> class.
    /// </summary>
    /// <param name="action">The action that failed.</param>
    public ScriptException(ActionEntity action)
      : base()
    {
      _action=action;
    }
    /// <summary>
    /// Initializes a new instance of the <see cref="ScriptException" /> class.
    /// </summary>
    /// <param name="action">The action that failed.</param>
    /// <param name="message">The message that describes the error.</param>
    public ScriptException(ActionEntity action,string message)
      : base(message)
    {
      _action=action;
    }
    /// <summary>
    /// Initializes a new instance of the <see cref="ScriptException" /> class.
    /// </summary>
    /// <param name="action">The action that failed.</param>
    /// <param name="innerException">The exception that caused the failure.</param>
    public ScriptException(ActionEntity action,Exception innerException)
      : base(innerException.Message,innerException)
    {
      _action=action;
    }

    #endregion Constructors
  }
}
