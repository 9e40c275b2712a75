namespace VALRIVIA.Framework.Net.TraceRoute
{
	/// <summary>
	/// Represents the method that handles the end of an asynchronous trace route.
	/// </summary>
	public delegate void TraceRouteCompletedEventHandler(object sender, TraceRouteCompletedEventArgs e);

	/// <summary>
	/// Represents the method that handles the end of one hop of a trace route.
	/// </summary>
	public delegate void TraceRouteHopCompletedEventHandler(object sender, TraceRouteHopCompletedEventArgs e);

	/// <summary>
	/// Represents the method that handles one timing of a hop of a trace route.
	/// </summary>
	public delegate void TraceRouteTimingCompletedEventHandler(object sender, TraceRouteTimingCompletedEventArgs e);
}
