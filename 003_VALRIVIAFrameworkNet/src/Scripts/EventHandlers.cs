namespace VALRIVIA.Framework.Net.Scripts
{
  /// <summary>
  /// Represents the method that handles an action executing or executed.
  /// </summary>
  /// <param name="sender">The source of the event.</param>
  /// <param name="e">The device, the action, the response and the exception.</param>
  public delegate void ActionExecutionEventHandler(object sender,ActionExecutionEventArgs e);

  /// <summary>
  /// Represents the method that handles a change of the status of a device.
  /// </summary>
  /// <param name="sender">The source of the event.</param>
  /// <param name="e">The event type, the device and the exception.</param>
  public delegate void StatusChangedEventHandler(object sender,StatusChangedEventArgs e);
}
