#region Using Directives

using System;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// ActionExecutionEventArgs Class.
  /// </summary>
  public class ActionExecutionEventArgs:EventArgs
  {
    #region Attributes and Property

    #region Local Attributes

    private DateTime _date;
    private INetDevice _device;
    private ActionEntity _action;
    private string _directResponse;
    private Exception _exception;

    #endregion Local Attributes

    #region Public Property

    /// <summary>
    /// Date Representative Property.
    /// </summary>
    public DateTime Date
    {
      get { return _date; }
    }
    /// <summary>
    /// Device Representative Property.
    /// </summary>
    public INetDevice Device
    {
      get { return _device; }
    }
    /// <summary>
    /// Action Representative Property.
    /// </summary>
    public ActionEntity Action
    {
      get { return _action; }
    }
    /// <summary>
    /// ExpectedResponse Representative Property.
    /// </summary>
    public string ExpectedResponse
    {
      // Never returns null; a missing action or empty Response gives String.Empty.
      get { return (_action!=null && !String.IsNullOrEmpty(_action.Response)) ? _action.Response : String.Empty; }
    }
    /// <summary>
    /// DirectResponce Representative Property.
    /// </summary>
    public string DirectResponce
    {
      // Empty, not null, when built without a response.
      get { return _directResponse; }
    }
    /// <summary>
    /// Exception Representative Property.
    /// </summary>
    public Exception Exception
    {
      get { return _exception; }
    }

    #endregion Public Property

    #endregion Attributes and Property





    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="ActionExecutionEventArgs" /> class.
    /// </summary>
    /// <param name="device">The <see cref="INetDevice" /> executed the action.</param>
    /// <param name="action">The executed action.</param>
    public ActionExecutionEventArgs(INetDevice device,ActionEntity action)
      : this(device,action,String.Empty,null)
    {
    }
    /// <summary>
    /// Initializes a new instance of the <see cref="ActionExecutionEventArgs" /> class.
    /// </summary>
    /// <param name="device">The <see cref="INetDevice" /> executed the action.</param>
    /// <param name="action">The executed action.</param>
    /// <param name="directResponse">The actual response received from the connected device.</param>
    public ActionExecutionEventArgs(INetDevice device,ActionEntity action,string directResponse)
      : this(device,action,directResponse,null)
    {
    }
    /// <summary>
    /// Initializes a new instance of the <see cref="ActionExecutionEventArgs" /> class.
    /// </summary>
    /// <param name="device">The <see cref="INetDevice" /> executed the action.</param>
    /// <param name="action">The executed action.</param>
    /// <param name="exception">An instance of <see cref="Exception" />.</param>
    public ActionExecutionEventArgs(INetDevice device,ActionEntity action,Exception exception)
      : this(device,action,String.Empty,exception)
    {
    }
    /// <summary>
    /// Initializes a new instance of the <see cref="ActionExecutionEventArgs" /> class.
    /// </summary>
    /// <param name="device">The <see cref="INetDevice" /> executed the action.</param>
    /// <param name="action">The executed action.</param>
    /// <param name="directResponse">The actual response received from the connected device.</param>
    /// <param name="exception">An instance of <see cref="Exception" />.</param>
    public ActionExecutionEventArgs(INetDevice device,ActionEntity action,string directResponse,Exception exception)
    {
      // Stamped with local time when the args object is built, which for queued handlers is before
      // they run.
      _date=DateTime.Now;
      _device=device;
      _action=action;
      _directResponse=directResponse;
      _exception=exception;
    }

    #endregion Constructors
  }
}
