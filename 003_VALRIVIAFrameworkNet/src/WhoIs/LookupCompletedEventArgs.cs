using System;
using System.Net.Sockets;

namespace VALRIVIA.Framework.Net.WhoIs
{
	/// <summary>
	/// WhoIs完成事件参数
	/// </summary>
	public class LookupCompletedEventArgs : EventArgs
	{
		/// <summary>
		/// This is the value returned by BeginLookup; a handler passes it to EndLookup to get the
		/// answer or the exception.
		/// </summary>
		private IAsyncResult _asyncResult;

		/// <summary>
		/// 获取异步WhoIs操作的状态
		/// </summary>
		public IAsyncResult AsyncResult
		{
			get
			{
				return this._asyncResult;
			}
		}

		/// <summary>
		/// 初始化WhoIs完成事件参数的新实例
		/// </summary>
		/// <param name="asyncResult">异步结果</param>
		internal LookupCompletedEventArgs(IAsyncResult asyncResult)
		{
			this._asyncResult = asyncResult;
		}
	}
}
