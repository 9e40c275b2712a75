using System;
using System.Security.Permissions;

namespace VALRIVIA.Framework.Net.TraceRoute
{
    /// <summary>
    /// Represents an exception associated with a failure to trace a route.
    /// </summary>
    public class TraceRouteException : ApplicationException
    {
        /// <summary>
        /// Initializes a new instance of the TraceRouteException class.
        /// </summary>
        /// <param name="message">The message of the exception.</param>
        internal TraceRouteException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the TraceRouteException class.
        /// </summary>
        /// <param name="message">The message of the exception.</param>
        /// <param name="innerException">The inner exception.</param>
        internal TraceRouteException(string message, Exception innerException)
            : base(message, innerException)
        {
        }
    }
}
