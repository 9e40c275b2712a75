using System;
using VALRIVIA.Framework.Net.TraceRoute;



namespace VALRIVIA.Framework.Net.TraceRoute
{
	/// <summary>
	/// Event arguments object object that is returned when a TraceRouteHop event completes.
	/// </summary>
	/// <remarks>It contains the TraceRouteHop object that has completed.</remarks>
	public class TraceRouteHopCompletedEventArgs : EventArgs
	{
		/// <summary>
		/// Set only by the internal constructor, so the hop is fixed for the life of the event
		/// arguments.
		/// </summary>
		private TraceRouteHop _traceRouteHop;

		/// <summary>
		/// Gets the trace route details for a single hop.
		/// </summary>
		/// <value>The TraceRouteHop object containing the trace route details.</value>
		public TraceRouteHop TraceRouteHop
		{
			get
			{
				return this._traceRouteHop;
			}
		}

		internal TraceRouteHopCompletedEventArgs(TraceRouteHop traceRouteHop)
		{
			this._traceRouteHop = traceRouteHop;
		}
	}
}
