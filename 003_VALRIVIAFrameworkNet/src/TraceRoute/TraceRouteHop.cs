using System.Collections;
using System.Text;


namespace VALRIVIA.Framework.Net.TraceRoute
{
	/// <summary>
	/// Represents all of the information about a specific "hop" (router),
	/// including the IP address and domain name of the router, plus an
	/// ArrayList containing all of the response times to that router.
	/// </summary>
	public class TraceRouteHop
	{
		private bool _destinationReached;

		public bool DestinationReached
		{
			get
			{
				return this._destinationReached;
			}

			set
			{
				this._destinationReached = value;
			}
		}

		private int _hopNumber;

		public int HopNumber
		{
			get
			{
				return this._hopNumber;
			}

			set
			{
				this._hopNumber = value;
			}
		}

		private string _serverAddress;

		public string ServerAddress
		{
			get
			{
				return this._serverAddress;
			}

			set
			{
				this._serverAddress = value;
			}
		}

		private string _serverName;

		public string ServerName
		{
			get
			{
				return this._serverName;
			}

			set
			{
				this._serverName = value;
			}
		}

		/// <summary>
		/// Created once and exposed read-only; callers add timings to this list rather than replace
		/// it.
		/// </summary>
		private IList _traceRouteTimings = new ArrayList();

		public IList TraceRouteTimings
		{
			get
			{
				return _traceRouteTimings;
			}
		}

		public override string ToString()
		{
			// Prefer the resolved name; fall back to the raw address when no name was resolved, so
			// the hop always shows something.
			string server = this._serverName;
			if (string.IsNullOrEmpty(server))
			{
				server = this._serverAddress;
			}

			StringBuilder result = new StringBuilder();
			result.AppendFormat("Hop={0}, Server={1}", this._hopNumber, server);

			// Add each of the timings to the end of the string
			foreach (TraceRouteTiming timing in TraceRouteTimings)
			{
				string timingString = timing.ToString();
				if (!string.IsNullOrEmpty(timingString))
				{
					result.AppendFormat(", {0}", timingString);
				}
			}

			return result.ToString();
		}
	}
}
