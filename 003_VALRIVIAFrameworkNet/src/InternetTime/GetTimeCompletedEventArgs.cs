/*
 * Carries the IAsyncResult of a finished BeginGetTime so GetTimeCompleted handlers can pass it to
 * EndGetTime.
 */
using System;

namespace VALRIVIA.Framework.Net.InternetTime
{
	public class GetTimeCompletedEventArgs : EventArgs
	{
		internal GetTimeCompletedEventArgs(IAsyncResult asyncResult)
		{
			_asyncResult = asyncResult;
		}

		private System.IAsyncResult _asyncResult;
		public System.IAsyncResult AsyncResult
		{
			get{ return _asyncResult;}
		}
	}
}
