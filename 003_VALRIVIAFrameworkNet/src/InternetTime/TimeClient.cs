namespace VALRIVIA.Framework.Net.InternetTime
{
	using System;
	using System.Net;
	using System.Net.Sockets;

	/// <summary>
	/// タイム サーバーにアクセスしてインターネット時刻を取得するクラスです。
	/// </summary>
	public class TimeClient : AbstructInternetTime
	{
		/// <summary>
		/// デフォルトの接続先UDPポート番号を使用します。
		/// </summary>
		protected override int ServerPort { get { return 37; } }

		/// <summary>
		/// インターネット時刻を取得するシステムのアドレスを指定して、
		/// TimeClient クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <param name="serverAddress">インターネット時刻を返すタイム サーバーの IP アドレスまたは DNS 名。</param>
		public TimeClient( string serverAddress ) : base( serverAddress ) { }

		/// <summary>
		/// 現在の世界協定時刻を返します。
		/// </summary>
		/// <returns>
		/// 現在の世界協定時刻。
		/// </returns>
		public override DateTime GetTime()
		{
			// Any failure other than InternetTimeException is rethrown wrapped, so callers only
			// need to catch InternetTimeException.
			try
			{
				using( Socket so = new Socket( AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp ) )
				{
					// アドレスを解決します。
					IPAddress addr = null;
					try
					{
						// IP アドレスとして記述されているか？
						addr = IPAddress.Parse( Server );
					}
					catch( FormatException )
					{
						// ドメイン名として名前解決します。
						addr = VALRIVIA.Framework.Util.NetworkUtils.GetHostAddress( Server );
					}
					// データを送受信するときのタイムアウト ミリ秒を設定します。
					so.SetSocketOption( SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, Timeout );
					// インターネット上の時刻サーバーに UDP で接続します。
					so.Connect( addr, ServerPort );
					// ダミーデータを送信します。
					byte[] buffer = new byte[ 4 ];
					// Sends one zero byte: the server answers any datagram (Mono sends nothing for
					// a zero-length one), and the four-byte buffer is reused to receive the reply.
					so.Send( buffer, 1, SocketFlags.None );
					int len = so.Receive( buffer, buffer.Length, SocketFlags.None );
					// The reply must hold a full 32-bit seconds count; fewer bytes cannot be
					// decoded.
					if( len < 4 )
					{
						throw new ArgumentException( "受信したバイト数が少なすぎます。受信バイト数 = " + len );
					}
					// ビッグエンディアンで扱われている数値をリトルエンディアンに変更します
					Array.Reverse( buffer );
					// データから時刻を計算します。
					uint sec = BitConverter.ToUInt32( buffer, 0 );
					// The seconds count from the server is measured from 1900-01-01; 3,600 seconds
					// gives 1900-01-01 01:00.
					return new DateTime( 1900, 1, 1 ) + new TimeSpan( sec * TimeSpan.TicksPerSecond );
				} // using( Socket so = new Socket( AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp ) )
			}
			catch( InternetTimeException )
			{
				throw;
			}
			catch( Exception err )
			{
				// 発生した例外をラップして再スローします。
				throw new InternetTimeException( err.Message, err );
			}
		}
	}
}
