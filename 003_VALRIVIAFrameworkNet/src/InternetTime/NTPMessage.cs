/*
 * Models a 48-byte NTP packet and converts between DateTime or TimeSpan and 64-bit NTP timestamps.
 * A timestamp holds whole seconds since 1900-01-01 in its upper 32 bits and a binary fraction of a
 * second in its lower 32 bits. The first packet word lives in a BitVector32 split into header
 * sections. The parsing constructor and ToByteArray use the same big-endian field order, and the
 * offset and delay methods work in timestamp units of 2^-32 seconds.
 */
using System;
using System.Collections.Specialized;
using System.IO;

namespace VALRIVIA.Framework.Net.InternetTime
{
	/// <summary>NTPクライアント
	/// </summary>
	internal class NTPMessage
	{
		/// <summary>
		/// Four 32-bit words plus four 64-bit timestamps: 4*4 + 4*8 = 48 bytes.
		/// </summary>
		public const int NTPMessageLength = 48;

		/// <summary>
		/// One tick is 100 ns, so a second is 10^7 ticks.
		/// </summary>
		public const long HundredNanoSecondsPerSecond = 10000000L;

		#region プライベートなメンバ

		private BitVector32 _flags;

		/// <summary>
		/// Each section is placed directly above the one passed to it, so the chain fixes the wire
		/// layout: precision bits 0-7, poll 8-15, stratum 16-23, mode 24-26, version 27-29 and leap
		/// indicator 30-31. Static initializers run in textual order, so each section must be
		/// declared after the one it follows.
		/// </summary>
		private static readonly BitVector32.Section _precision 
				= BitVector32.CreateSection(255);

		private static readonly BitVector32.Section _poll 
				= BitVector32.CreateSection(255, _precision);

		private static readonly BitVector32.Section _stratum 
				= BitVector32.CreateSection(255, _poll);

		private static readonly BitVector32.Section _mode 
				= BitVector32.CreateSection(7, _stratum);

		private static readonly BitVector32.Section _versionNumber 
				= BitVector32.CreateSection(4, _mode);

		private static readonly BitVector32.Section _leapIndicator =
			BitVector32.CreateSection(3, _versionNumber);
		#endregion

		#region 読み取り
		
		public int LeapIndicator
		{
			get {return _flags[_leapIndicator];}
			set { _flags[_leapIndicator] = value;}
		}
	
		public int Mode
		{
			get {return _flags[_mode];}
			set { _flags[_mode] = value;}
		}

		private ulong _originateTimestamp;
		public ulong OriginateTimestamp
		{
			get {return _originateTimestamp;}
			set {_originateTimestamp = value;}
		}

		public int Poll
		{
			get {return _flags[_poll];}
			set { _flags[_poll] = value;}
		}

		public int Precision
		{
			get {return _flags[_precision];}
			set { _flags[_precision] = value;}
		}

		private ulong _receiveTimestamp;
		public ulong ReceiveTimestamp
		{
			get {return _receiveTimestamp;}
			set {_receiveTimestamp = value;}
		}

		private int _referenceId;
		public int ReferenceId
		{
			get {return _referenceId;}
			set {_referenceId = value;}
		}

		private ulong _referenceTimestamp;
		public ulong ReferenceTimestamp
		{
			get {return _referenceTimestamp;}
			set {_referenceTimestamp = value;}
		}

		private int _rootDelay;
		public int RootDelay
		{
			get {return _rootDelay;}
			set {_rootDelay = value;}
		}
		
		private int _rootDispersion;
		public int RootDispersion
		{
			get {return _rootDispersion;}
			set {_rootDispersion = value;}
		}

		public int Stratum
		{
			get {return _flags[_stratum];}
			set { _flags[_stratum] = value;}
		}

		private ulong _transmitTimestamp;
		public ulong TransmitTimestamp
		{
			get {return _transmitTimestamp;}
			set {_transmitTimestamp = value;}
		}

		public int VersionNumber
		{
			get {return _flags[_versionNumber];}
			set { _flags[_versionNumber] = value;}
		}
		#endregion

		#region コンストラクタ
		/// <summary>ローカルで NTP メッセージを作成する際に使用します
		/// </summary>
		public NTPMessage()
		{
			// Starts from a zero word and then fills the client header. With leap 3, version 4 and
			// mode 3 the word is 0xE3000000, so the first byte on the wire is 0xE3. The timestamps
			// stay 0 until the caller sets them.
			_flags = new BitVector32();

			LeapIndicator = 3;	//我々としては常にこのフォーマットでNTPメッセージを作成すべき
			VersionNumber = 4;	//ライブラリの実装に応じて変更すべき
			Mode = 3;			//NTPクライアントの場合クライアント(3)
			Stratum = 0;
		}

		/// <summary>
		/// Reads the fields in the same order that ToByteArray writes them. bytes needs at least 48
		/// bytes; with fewer, ReadBytes returns a short array and BitConverter throws.
		/// </summary>
		public NTPMessage(byte[] bytes, int length)
		{
			_flags = new BitVector32();

			using(MemoryStream sr = new MemoryStream(bytes))
			{
				using(BinaryReader br = new BinaryReader(sr))
				{
					
				_flags = new BitVector32 (ReadBigEndianInt(br));	
					_rootDelay         = ReadBigEndianInt(br);
					_rootDispersion    = ReadBigEndianInt(br);
					_referenceId       = ReadBigEndianInt(br);
					_referenceTimestamp= ReadBigEndianUlong(br);
					_originateTimestamp= ReadBigEndianUlong(br);
					_receiveTimestamp  = ReadBigEndianUlong(br);
					_transmitTimestamp = ReadBigEndianUlong(br);
				}
			}
		}
		#endregion

		#region メソッド

		//to NTPTimestamp 
		public static ulong Convert(DateTime dateTime) 
		{
			// Measures from the NTP epoch and ignores the DateTime Kind, so callers pass UTC. For
			// example, 1.5 s after 1900-01-01 gives 0x0000000180000000.
			return Convert(dateTime - new DateTime(1900, 1, 1));
		}

		//to NTPTimestamp
		public static ulong Convert(TimeSpan timeSpan) 
		{
			// 整数部を取得
			uint intPart = System.Convert.ToUInt32(
				timeSpan.Ticks / HundredNanoSecondsPerSecond);

			// 小数部を取得
			uint fracPart = System.Convert.ToUInt32(
				System.Convert.ToSingle(
				System.Convert.ToUInt64(timeSpan.Ticks) - 
				System.Convert.ToUInt64(intPart * HundredNanoSecondsPerSecond)) /
				10000000.0F * 4294967296.0F);

			// The fraction goes through float, which keeps about 24 significant bits. A time
			// before 1900, or more than uint.MaxValue seconds after it, makes ToUInt32 throw
			// OverflowException.
			return ((ulong)intPart << 32) | fracPart;
		}

		//from NTPTimestamp
		public static DateTime ConvertToDateTime(ulong ntpTimestamp) 
		{
			// The result has Kind Unspecified, even though the value is UTC.
			return new DateTime(1900, 1, 1) + 
				ConvertToTimeSpan(ntpTimestamp);
		}

		//from NTPTimestamp
		public static TimeSpan ConvertToTimeSpan(ulong ntpTimestamp) 
		{
			// 整数部を取得
			ulong intPart =	ntpTimestamp >> 32;

			// 小数部を取得
			ulong fracPart = ntpTimestamp & 0xFFFFFFFFUL;

			// This reverses Convert: whole seconds become ticks in ulong, and the fraction goes
			// through float. For example, 0x0000000180000000 gives 1.5 s.
			return new TimeSpan(System.Convert.ToInt64(
				intPart * // 整数部
				System.Convert.ToUInt64(HundredNanoSecondsPerSecond)) + // Tickに変換
				System.Convert.ToInt64(
				System.Convert.ToSingle(fracPart) / 
				4294967296.0F * 10000000.0F)); // 小数部をTickに変換してくっ付ける
		}

	
		//doubleword逆転して読み込む   → 4バイト 
		private int ReadBigEndianInt(BinaryReader reader)
		{
			// The NTP fields are big-endian, so on little-endian hosts the bytes are reversed
			// before BitConverter reads them in host order.
			byte[] bytes = reader.ReadBytes(4);
			if (BitConverter.IsLittleEndian)
				Array.Reverse(bytes);

			return BitConverter.ToInt32(bytes, 0);
		}

		//ulong型の読み込み                  →  8バイト 
		private ulong ReadBigEndianUlong(BinaryReader reader)
		{
			byte[] bytes = reader.ReadBytes(8);
			if (BitConverter.IsLittleEndian)
				Array.Reverse(bytes);

			return BitConverter.ToUInt64(bytes, 0);
		}
	

		//到着時刻-送出時刻+（返送時刻-現在時刻）/2
		//返送時刻、現在時刻を使用
		public long CalculateLocalClockOffset()
		{
			// T4 is read when the method is called, so any delay after the reply arrives shifts
			// the offset.
			ulong t4 =  Convert(DateTime.UtcNow);

			// Computes ((T2-T1)+(T3-T4))/2, where T1 is the originate timestamp that the server
			// echoes back. unchecked reinterprets the wrapped ulong differences as signed values,
			// so a server behind the local clock gives a negative result. Example in seconds:
			// T1=100, T2=102, T3=102, T4=100.5 gives (2+1.5)/2 = 1.75, returned as 1.75*2^32.
			return unchecked(((long)(ReceiveTimestamp - OriginateTimestamp) +
				(long)(TransmitTimestamp - t4)) / 2);
		}

		//到着時刻-送出時刻-（返送時刻-現在時刻）
		//NTPバージョン3仕様
		public long CalculateRoundtripDelay()
		{
			ulong t4 = Convert(DateTime.UtcNow);
			
			// Computes (T4-T1)-(T3-T2). A negative result ends in OverflowException, either in a
			// checked subtraction or in Convert.ToInt64 on the wrapped ulong.
			return System.Convert.ToInt64((t4 - OriginateTimestamp) - 
			   (TransmitTimestamp - ReceiveTimestamp));
		}

		//バイト配列出力
		public byte[] ToByteArray()
		{
			// The MemoryStream writes into this fixed array in place and cannot grow, so the bytes
			// stay filled after the using blocks dispose the stream.
			byte[] bytes = new byte[NTPMessageLength];

			using (MemoryStream sw = new MemoryStream(bytes))
			{
				using (BinaryWriter bw = new BinaryWriter(sw))
				{
					//                                                                     byte数
					WriteBigEndian(bw, _flags.Data);                //                       4  
					WriteBigEndian(bw, _rootDelay);                 //                       4
					WriteBigEndian(bw, _rootDispersion);            //                       4
					WriteBigEndian(bw, _referenceId);               //                       4
					WriteBigEndian(bw, _referenceTimestamp);        //                       8
					WriteBigEndian(bw, _originateTimestamp);		//                       8
					WriteBigEndian(bw, _receiveTimestamp);			//                       8
					WriteBigEndian(bw, _transmitTimestamp);		//                       8
				}
			}

			return bytes;
		}
	
		/// <summary>
		/// Writes a 32-bit field such as the flags word (_flags.Data) in big-endian order.
		/// </summary>
		private void WriteBigEndian(BinaryWriter writer, int value)
		{
			byte[] bytes = BitConverter.GetBytes(value);
			if (BitConverter.IsLittleEndian)
				Array.Reverse(bytes);
			writer.Write(bytes);
		}

		private void WriteBigEndian(BinaryWriter writer, ulong value)
		{
			byte[] bytes = BitConverter.GetBytes(value);
			if (BitConverter.IsLittleEndian)
				Array.Reverse(bytes);
			writer.Write(bytes);
		}
		#endregion
	}
}
