/*
 * Base class for clients that read the time from a network time server. It holds the server host
 * or address, a receive timeout in milliseconds (5000 by default) and a port that each subclass
 * supplies, and it leaves GetTime to the subclass. The asynchronous calls wrap GetTime in a
 * private delegate and run it with BeginInvoke. With the default callback, OnGetTimeCompleted
 * raises GetTimeCompleted, and the handler passes the event args' AsyncResult to EndGetTime to get
 * the time or the exception.
 */
using System;

namespace VALRIVIA.Framework.Net.InternetTime
{
	
	public abstract class AbstructInternetTime
	{
		#region プロパティ
		/// <summary>
		/// Port that GetTime connects to; subclasses return a fixed number.
		/// </summary>
		protected abstract int ServerPort { get; }
		#endregion

		/// <summary>サーバー
		/// </summary>

		private string _server = "";
		protected string Server
		{
			get {return _server;}
		}
			
		#region コンストラクタ
		/// <summary>サーバーをホスト名で指定して
		/// インスタンスを作成します。
		/// </summary>
		/// <param name="hostNameOrAddress">
		/// サーバーのアドレス(IPアドレスまたはホスト名)
		/// </param>
		public AbstructInternetTime(string hostNameOrAddress)
		{
			_server = hostNameOrAddress;
		}
		#endregion

		#region 抽象メソッド

		/// <summary>指定したタイムサーバーから時刻情報を取得します。
		/// </summary>
		/// <returns>指定したタイムサーバーから取得した時刻情報</returns>
		public abstract DateTime GetTime();

		#endregion

		/// <summary>通信のタイムアウト時間（ミリ秒単位）
		/// </summary>
		private int _timeout = 5000;
		public int Timeout
		{
			get {return _timeout;}
			set {_timeout = value;}
		}

		#region 非動期モデル
		//非同期メソット
		private delegate DateTime GetTimeDelegate();

		private System.ComponentModel.ISynchronizeInvoke _synchronizingObject;
		public System.ComponentModel.ISynchronizeInvoke SynchronizingObject 
		{
			get{ return _synchronizingObject;}
			set{ _synchronizingObject = value;}
		}


		//非同期完了イベント
		private GetTimeCompletedEventHandler _getTimeCompleted=null;
		
		public event GetTimeCompletedEventHandler GetTimeCompleted
		{
			add{ _getTimeCompleted += value;	}
			remove{ _getTimeCompleted -= value; }
		}


		public IAsyncResult BeginGetTime()
		{
			return BeginGetTime(null);
		}
		
		public IAsyncResult BeginGetTime(object state)
		{
			return BeginGetTime(state, new AsyncCallback(OnGetTimeCompleted));
		}

		/// <summary>
		/// When the caller supplies its own callback, GetTimeCompleted is not raised, and the
		/// caller must call EndGetTime itself.
		/// </summary>
		public IAsyncResult BeginGetTime(object state, AsyncCallback callback)
		{
			GetTimeDelegate d = new GetTimeDelegate(this.GetTime);
			return d.BeginInvoke(callback, 
				state);
		}

		private void OnGetTimeCompleted(IAsyncResult ar)
		{
			if(null!=_getTimeCompleted)
			{
				// GUIアプリケーションの場合
				if(null!=_synchronizingObject)
				{
					// Posts the handlers to the synchronizing object's thread without waiting;
					// with no object set, they run on the thread that ran GetTime.
					this._synchronizingObject.BeginInvoke(_getTimeCompleted, 
						new object[] {this, 
										 new GetTimeCompletedEventArgs(ar)});
				}
				else
				{
					_getTimeCompleted(this, new GetTimeCompletedEventArgs(ar));	
				}
			}
		}

		/// <summary>
		/// The delegate is recovered from the AsyncResult, so ar must come from BeginGetTime on
		/// this class. EndInvoke blocks until GetTime ends and rethrows any exception it threw.
		/// </summary>
		public DateTime EndGetTime(IAsyncResult ar)
		{
			//非同期完了
			GetTimeDelegate d = (GetTimeDelegate)((System.Runtime.Remoting.Messaging.AsyncResult)ar).AsyncDelegate;
			return d.EndInvoke(ar);
		}
		#endregion
	}
}
