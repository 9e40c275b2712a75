#region Using Directives

using System;
using System.ComponentModel;

#endregion Using Directives

namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// ScriptContoller Class.
  /// </summary>
  public class ScriptController
  {
    #region Attributes and Property

    #region Local Attributes

    private ISynchronizeInvoke _synchronizingObject;
    private ISynchronizeInvoke _debuggingObject;

    // script Run 開始・終了の追跡を行う処理を定義する

        private ActionExecutionEventHandler _actionExecuting;
    private ActionExecutionEventHandler _actionExecuted;

    #endregion Local Attributes

    #region Public Property

    /// <summary>
    /// SynchronizingObject Representative Property.
    /// </summary>
    public ISynchronizeInvoke SynchronizingObject
    {
      get { return _synchronizingObject; }
      set { _synchronizingObject=value; }
    }
    /// <summary>
    /// DebuggingObject Representative Property.
    /// </summary>
    public ISynchronizeInvoke DebuggingObject
    {
      get { return _debuggingObject; }
      set { _debuggingObject=value; }
    }

        /// <summary>
        /// ActionExecuting Representative Event.
        /// </summary>
        public event ActionExecutionEventHandler ActionExecuting
    {
      add { _actionExecuting+=value; }
      remove { _actionExecuting-=value; }
    }
    /// <summary>
    /// ActionExecuted Representative Event.
    /// </summary>
    public event ActionExecutionEventHandler ActionExecuted
    {
      add { _actionExecuted+=value; }
      remove { _actionExecuted-=value; }
    }

    #endregion Public Property

    #endregion Attributes and Property











    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="ScriptController" /> class.
    /// </summary>
    public ScriptController()
    {
      // NOP
    }

    #endregion Constructors

    #region Methods

    /// <summary>
    /// Raises the ActionExecuting event.
    /// </summary>
    /// <param name="device">The <see cref="INetDevice" /> executing the action.</param>
    /// <param name="action">The action being executed.</param>
    protected void OnActionExecuting(INetDevice device,ActionEntity action)
    {
      if(_actionExecuting!=null)
      {
        if(_synchronizingObject!=null)
        {
          // Marshalled without waiting, so the executing handler may run after the action has
          // already started.
          _synchronizingObject.BeginInvoke(_actionExecuting,new object[]{ this, new ActionExecutionEventArgs(device,action) });
        }
        else
        {
          _actionExecuting(this,new ActionExecutionEventArgs(device,action));
        }
      }
    }
    /// <summary>
    /// Raises the ActionExecuted event.
    /// </summary>
    /// <param name="device">The <see cref="INetDevice" /> that executed the action.</param>
    /// <param name="action">The executed action.</param>
    /// <param name="directResponse">The actual response received from the connected device.</param>
    /// <param name="exception">An instance of <see cref="Exception" />.</param>
    protected void OnActionExecuted(INetDevice device,ActionEntity action,string directResponse,Exception exception)
    {
      // The debugging notification below is sent only when ActionExecuted has subscribers.
      if(_actionExecuted!=null)
      {
        if(_synchronizingObject!=null)
        {
          _synchronizingObject.BeginInvoke(_actionExecuted,new object[]{ this, new ActionExecutionEventArgs(device,action,directResponse,exception) });
        }
        else
        {
          _actionExecuted(this,new ActionExecutionEventArgs(device,action,directResponse,exception));
        }

        if(_debuggingObject!=null)
        {
          _debuggingObject.BeginInvoke(_actionExecuted,new object[]{ this, new ActionExecutionEventArgs(device,action,directResponse,exception) });
        }
      }
    }

    #endregion Methods
  }
}
