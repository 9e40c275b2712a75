/*
 * Reads the time from an NTP server. It resolves the server, connects an IPv4 UDP socket to port
 * 123 with the base timeout, and sends a client request stamped with the current UTC time. It then
 * reads a 48-byte reply and returns the local UTC time corrected by the computed clock offset. Any
 * failure other than InternetTimeException is rethrown wrapped in one.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Text;

namespace VALRIVIA.Framework.Net.InternetTime
{
	/// <summary>ネットワークタイムサーバーから時刻を取得するクラス
	/// </summary>
	public class NetworkTimeClient : AbstructInternetTime
	{		

		#region プロパティ
		/// <summary>ネットワークタイムのポート番号 (123)
		/// </summary>
		protected override int ServerPort
		{
			get{return 123;}
		}
		#endregion

		#region コンストラクタ
		/// <summary>サーバーをホスト名で指定して
		/// インスタンスを作成します。
		/// </summary>
		/// <param name="serverAddress">
		/// サーバーのアドレス(IPアドレスまたはホスト名)
		/// </param>
		public NetworkTimeClient(
			string serverAddress) : base(serverAddress)
		{
		}
		#endregion

		#region 取得メソッド
		
		/// <summary>指定したネットワークタイムサーバーから時刻情報を取得します。
		/// </summary>
		/// <returns>指定したネットワークタイムサーバーから取得した時刻情報</returns>
		public override DateTime GetTime()
		{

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

					// Timeout is in milliseconds; when it elapses, Receive throws a
					// SocketException, which the outer catch wraps.
					soc.SetSocketOption(SocketOptionLevel.Socket, 
						SocketOptionName.ReceiveTimeout, Timeout);

					// On UDP, Connect only sets the default peer, so Send and Receive need no
					// endpoint.
					soc.Connect(ipAddress, ServerPort);

					//メッセージを作成し送信
					NTPMessage requestPacket = new NTPMessage();
					// This becomes T1; the server copies it into its originate timestamp, and
					// CalculateLocalClockOffset reads it from there.
					requestPacket.TransmitTimestamp = NTPMessage.Convert(DateTime.UtcNow);

					byte[] sendBytes = requestPacket.ToByteArray();
					soc.Send(sendBytes, sendBytes.Length, SocketFlags.None);

					sendBytes = new byte[48];					
					int responseLength = soc.Receive(sendBytes, sendBytes.Length, SocketFlags.None);


					// A short reply throws ArgumentException, which the outer catch turns into
					// InternetTimeException.
					if (responseLength < 48)
					{
						throw new ArgumentException(
							"受信したバイト数が少なすぎます。受信バイト数 = " + responseLength);
					}

					//NTPのメッセージ受信
					NTPMessage responsePacket = new NTPMessage(sendBytes, responseLength);

					// The unchecked cast turns a negative offset into a large ulong, so the
					// default wrapping addition subtracts it. For example, a time of 1000.0 s with
					// an offset of -0.25 s gives 999.75 s after 1900.
					return NTPMessage.ConvertToDateTime(
						NTPMessage.Convert(DateTime.UtcNow) + 
						unchecked((ulong)responsePacket.CalculateLocalClockOffset()));
				}
			}
				//InternetTimeExceptionはそのままスルー
			catch(InternetTimeException)
			{
				// Rethrows the exception with its original stack, so it is not wrapped twice.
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
