namespace VALRIVIA.Framework.Net.TraceRoute
{
	/// <summary>
	/// Represents all of the information about a ping/ICMP response
	/// that is returned as part of a TraceRoute.
	/// </summary>
	public class TraceRouteTiming
	{
		private bool _responseReceived;

		public bool ResponseReceived
		{
			get
			{
				return this._responseReceived;
			}

			set
			{
				this._responseReceived = value;
			}
		}

		private int _responseTime;

		public int ResponseTime
		{
			get
			{
				return this._responseTime;
			}

			set
			{
				this._responseTime = value;
			}
		}

		private int _responseTimeToLive;

		public int ResponseTimeToLive
		{
			get
			{
				return this._responseTimeToLive;
			}

			set
			{
				this._responseTimeToLive = value;
			}
		}

		public override string ToString()
		{
			// An unanswered probe yields an empty string, which the hop's ToString relies on to
			// skip it.
			if (!this._responseReceived)
			{
				return string.Empty;
			}

			return string.Format("Time={0}ms, TTL={1}ms", this._responseTime, this._responseTimeToLive);
		}
	}
}
