using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.ComponentModel;

namespace VALRIVIA.Framework.Net.WhoIs
{
	/// <summary>
	/// WhoIs客户端组件
	/// </summary>
	public class WhoIsClient
	{
		private delegate string LookupDelegate(string query);

        private string _server = string.Empty;
        private int _timeout = 10000;
        private ISynchronizeInvoke _synchronizingObject;
        private LookupCompletedEventHandler _lookupCompleted;

        /// <summary>
        /// 获取或设置以毫秒为单位的发送操作的超时限制
        /// </summary>
        public int Timeout
        {
            get
            {
                return this._timeout;
            }
            set
            {
                this._timeout = value;
            }
        }
        /// <summary>
        /// 获取或设置同步机制,用于已调用委托的发送事件
        /// </summary>
        public ISynchronizeInvoke SynchronizingObject
        {
            get
            {
                return this._synchronizingObject;
            }
            set
            {
                this._synchronizingObject = value;
            }
        }
        
        /// <summary>
        /// 初始化WhoIs客户端组件的新实例
        /// </summary>
        /// <param name="hostNameOrAddress">主机名或地址</param>
        public WhoIsClient(string hostNameOrAddress)
        {
            this._server = hostNameOrAddress;
        }

		/// <summary>
		/// 异步WhoIs操作完成时发生
		/// </summary>
		public event LookupCompletedEventHandler LookupCompleted
		{
			add
			{
				this._lookupCompleted += value;
			}
			remove
			{
				this._lookupCompleted -= value;
			}
		}

		/// <summary>
		/// 开始异步WhoIs操作
		/// </summary>
		/// <param name="query">要进行查询的字符串</param>
		/// <returns>异步结果</returns>
		public IAsyncResult BeginLookup(string query)
		{
			return this.BeginLookup(query, null);
		}

		/// <summary>
		/// 开始异步WhoIs操作
		/// </summary>
		/// <param name="query">要进行查询的字符串</param>
		/// <param name="state">用户定义的对象，它限定或包含异步操作的信息</param>
		/// <returns>异步结果</returns>
		public IAsyncResult BeginLookup(string query, object state)
		{
			return this.BeginLookup(query, state, new AsyncCallback(this.OnLookupCompleted));
		}

		/// <summary>
		/// 开始异步WhoIs操作
		/// </summary>
		/// <param name="query">要进行查询的字符串</param>
		/// <param name="state">用户定义的对象，它限定或包含异步操作的信息</param>
		/// <param name="callback">异步操作完成时所调用的异步回调函数</param>
		/// <returns>异步结果</returns>
		public IAsyncResult BeginLookup(string query, object state, AsyncCallback callback)
		{
            LookupDelegate lookupDelegate = new LookupDelegate(this.Lookup);
			return lookupDelegate.BeginInvoke(query, callback, state);
		}

        /// <summary>
        /// 异步WhoIs操作完成时激活WhoIs操作完成事件
        /// </summary>
        /// <param name="ar">异步结果</param>
        private void OnLookupCompleted(IAsyncResult ar)
        {
            if (this._lookupCompleted != null)
            {
                if (this._synchronizingObject != null)
                {
                    // BeginInvoke does not wait, so handlers run later on the synchronizing
                    // object's thread.
                    this._synchronizingObject.BeginInvoke(this._lookupCompleted, new object[] { this, new LookupCompletedEventArgs(ar) });
                    return;
                }
                this._lookupCompleted(this, new LookupCompletedEventArgs(ar));
            }
        }

		/// <summary>
		/// 接收异步WhoIs操作的结果
		/// </summary>
		/// <param name="ar">挂起的异步WhoIs请求</param>
		/// <returns>WhoIs操作的结果</returns>
        public string EndLookup(IAsyncResult ar)
		{
			// Like Tcp.OnSend, this cast needs an IAsyncResult that came from BeginLookup. Any
			// exception that Lookup threw is thrown again from here.
			return ((LookupDelegate)((System.Runtime.Remoting.Messaging.AsyncResult)ar).AsyncDelegate).EndInvoke(ar);
		}

		/// <summary>
		/// 连接到远程WhoIs主机
        /// 执行WhoIs操作
		/// </summary>
		/// <param name="query">要进行查询的字符串</param>
		/// <returns>WhoIs回应的信息</returns>
        public string Lookup(string query)
		{
            try
            {
                using (TcpClient tcpClient = new TcpClient())
                {
                    IPAddress address = null;
                    try
                    {
                        address = IPAddress.Parse(this._server);
                    }
                    catch (FormatException)
                    {
                        // Only the first resolved IPv4 address is tried, since TcpClient() is IPv4,
                        // or the first address when there is none; WHOIS uses the fixed port 43.
                        address = VALRIVIA.Framework.Util.NetworkUtils.GetHostAddress(this._server);
                    }
                    tcpClient.Connect(address, 43);
                    tcpClient.ReceiveTimeout = tcpClient.SendTimeout = this._timeout;
                    TextWriter textWriter = new StreamWriter(tcpClient.GetStream());

                    // WriteLine ends the query with Environment.NewLine, which is CRLF on Windows,
                    // and the answer is read until the server closes the connection.
                    textWriter.WriteLine(query);
                    textWriter.Flush();
                    TextReader textReader = new StreamReader(tcpClient.GetStream());
                    // Both reader and writer default to UTF-8. The Timeout property limits each
                    // read and write, so a slow server ends in a WhoIsException.
                    return textReader.ReadToEnd();
                }
            }
            catch (WhoIsException)
            {
                throw;
            }
            catch (System.Exception ex)
            {
                // Every failure, including DNS and socket errors, reaches the caller as a
                // WhoIsException with the first exception kept as the inner exception.
                throw new WhoIsException(ex.Message, ex);
            }
		}
	}
}
