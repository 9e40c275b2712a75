using System;
using VALRIVIA.Framework.Net.TraceRoute;


namespace VALRIVIA.Framework.Net.TraceRoute
{
	/// <summary>
	/// Event arguments object object that is returned when a TraceRouteTiming event completes.
	/// </summary>
	/// <remarks>It contains the TraceRouteHop and TraceRouteTiming objects that have both completed.</remarks>
	public class TraceRouteTimingCompletedEventArgs : EventArgs
	{
		/// <summary>
		/// Both the hop and the timing are fixed at construction; the timing is one entry in this
		/// hop's timings.
		/// </summary>
		private TraceRouteHop _traceRouteHop;

		/// <summary>
		/// Gets the details for a single hop.
		/// </summary>
		/// <value>The TraceRouteHop object for a single hop.</value>
		public TraceRouteHop TraceRouteHop
		{
			get
			{
				return this._traceRouteHop;
			}
		}

		private TraceRouteTiming _traceRouteTiming;

		/// <summary>
		/// Gets the Ping timing for a particular Hop.
		/// </summary>
		/// <value>The TraceRouteTiming object for a single hop, containing the TTL and response time for hop.</value>
		public TraceRouteTiming TraceRouteTiming
		{
			get
			{
				return this._traceRouteTiming;
			}
		}

		internal TraceRouteTimingCompletedEventArgs(TraceRouteHop traceRouteHop, TraceRouteTiming traceRouteTiming)
		{
			this._traceRouteHop = traceRouteHop;
			this._traceRouteTiming = traceRouteTiming;
		}
	}
}
