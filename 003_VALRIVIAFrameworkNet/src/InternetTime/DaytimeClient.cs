using System;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace VALRIVIA.Framework.Net.InternetTime
{
	/// <summary>Daytimeサーバーから時刻を取得するクラス
	/// </summary>
	public class DaytimeClient : AbstructInternetTime
	{		
		#region プロパティ

		/// <summary>デイタイムのポート番号 (13)
		/// </summary>
		protected override int ServerPort
		{
			get{return 13;}
		}
		#endregion
	
		#region コンストラクタ
		/// <summary>サーバーをホスト名で指定して
		/// インスタンスを作成します。
		/// </summary>
		/// <param name="serverAddress">
		/// サーバーのアドレス(IPアドレスまたはホスト名)
		/// </param>
		public DaytimeClient(
			string serverAddress) : base(serverAddress)
		{

		}
		#endregion

		#region 取得メソッド

		/// <summary>指定したシンプルタイムサーバーから時刻情報を取得します。
		/// </summary>
		/// <returns>指定したシンプルタイムサーバーから取得した時刻情報</returns>
		public override System.DateTime GetTime()
		{

			// Any failure comes out as InternetTimeException, with the original exception kept as
			// the inner exception.
			try
			{
				using (Socket soc = new Socket(AddressFamily.InterNetwork,
					 SocketType.Dgram, ProtocolType.Udp))
				{
					IPAddress ipAddress=null;

					try
					{
						ipAddress = IPAddress.Parse(Server);
					}
					catch (FormatException)
					{
						// Uses the first resolved IPv4 address, since the socket is IPv4, or the
						// first address when there is none.
						ipAddress = VALRIVIA.Framework.Util.NetworkUtils.GetHostAddress(Server);
					}

					// Timeout is in milliseconds. A Receive that times out throws SocketException,
					// which is wrapped below.
					soc.SetSocketOption(SocketOptionLevel.Socket, 
						SocketOptionName.ReceiveTimeout, Timeout);

					// Connect on UDP only fixes the peer. Nothing is sent yet.
					soc.Connect(ipAddress, ServerPort);

					byte[] responseData = new byte[256];
					
					// Sends a one-byte datagram, which prompts a UDP daytime server to reply (Mono
					// sends nothing for a zero-length one). The buffer is reused for the reply.
					soc.Send(responseData, 1, SocketFlags.None);
					int responseLength = soc.Receive(responseData, 
						responseData.Length, SocketFlags.None);

					
					// Needs at least one byte. Longer replies are cut to 256 bytes.
					if (responseLength <= 0)
					{
						throw new ArgumentException(
							"受信したバイト数が少なすぎます。受信バイト数 = " + responseLength);
					}

					// The reply text is parsed with the current culture's DateTime.Parse rules, so
					// a format it does not recognise throws FormatException, which is wrapped
					// below.
					return DateTime.Parse(new ASCIIEncoding().GetString(
						responseData, 0, responseLength));
				}
			}
				//InternetTimeExceptionはそのままスルー
			catch(InternetTimeException)
			{
				throw;
			}
				//それ以外はInternetTimeException発行
			catch(Exception ex)
			{
				throw(new InternetTimeException(ex.Message, ex));
			}

		}
		#endregion
	}
}
