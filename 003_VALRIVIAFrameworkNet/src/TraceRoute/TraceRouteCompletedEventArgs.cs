using System;

namespace VALRIVIA.Framework.Net.TraceRoute
{
    /// <summary>
    /// Represents the event arguments passed to the event handlers of the TraceRouteClient.TraceRouteCompleted event.
    /// </summary>
    public class TraceRouteCompletedEventArgs : EventArgs
    {
        /// <summary>
        /// This is the value returned by BeginTraceRoute; handlers pass it to EndTraceRoute to get
        /// the hop list or the exception the trace threw.
        /// </summary>
        private IAsyncResult _asyncResult;

        /// <summary>
        /// Gets the state of the asynchronous TraceRoute operation.
        /// </summary>
        public IAsyncResult AsyncResult
        {
            get
            {
                return this._asyncResult;
            }
        }

        /// <summary>
        /// Initializes a new instance of the TraceRouteCompletedEventArgs class.
        /// </summary>
        /// <param name="asyncResult">The state of the asynchronous TraceRoute operation.</param>
        internal TraceRouteCompletedEventArgs(IAsyncResult asyncResult)
        {
            // The result is stored exactly as the delegate's completion callback received it.
            this._asyncResult = asyncResult;
        }
    }
}
