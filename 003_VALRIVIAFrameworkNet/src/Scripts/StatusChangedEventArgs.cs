/*
 * Event data for a status change that cannot be changed once built. It holds an integer event
 * type, the INetDevice involved and an exception, all set by the constructor and exposed
 * read-only.
 */
using System;

namespace VALRIVIA.Framework.Net.Scripts
{
	public class StatusChangedEventArgs : EventArgs
	{
		private int _eventType;
		public int EventType { get { return _eventType; } }

		private INetDevice _device;
		public INetDevice Device { get { return _device; } }

		private Exception _exception;
		public Exception Exception { get { return _exception; } }

		public StatusChangedEventArgs(int eventType, INetDevice device, Exception exception)
		{
			_eventType = eventType;
			_device = device;
			_exception = exception;
		}
	}
}
