/*
 * Wraps an IPv4 TCP socket so it can be connected, written and read either as blocking calls or
 * through delegate-based asynchronous calls, and supplies TcpStream as a stream adapter over it.
 * Socket options are kept in fields so they can be set before connecting, and Connect copies them
 * onto each new socket it creates. Send and Receive go through the Stream property, a
 * SegmentedStream built over a TcpStream whose Read, Write and Close call back into this class.
 * Send hands its socket flags to the internal Write through a shared field. Begin methods run the
 * blocking call on a delegate worker thread and report the outcome through the EndConnect, EndSend
 * and EndReceive events; with AutoReceive on, each finished receive starts the next one while
 * connected.
 */
using System;
using System.Globalization;
using System.Threading;
using System.ComponentModel;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Security.Principal;
using System.Text;
using System.Timers;

namespace VALRIVIA.Framework.Net
{
    /// <summary>
    /// 跨平台Tcp Socket操作类
    /// Tcp协议类
    /// </summary>
    public class Tcp
    {
		/// <summary>
		/// 缓冲区
		/// </summary>
        private byte[] buffer;

        /// <summary>
        /// Stays null until the first Connect, and each connect attempt replaces it; while it is
        /// null, the option getters return the stored fields instead of live socket values.
        /// </summary>
        private Socket _socket;
        private Encoding _encoding = Encoding.Default;
        private SegmentedStream _stream;
        /// <summary>
        /// In milliseconds; 0 turns off the connect timer in Connect, so a connect attempt can
        /// block for as long as the operating system allows.
        /// </summary>
        private int _connectTimeout = 10000;
        /// <summary>
        /// These option fields hold the caller's choices while no socket exists, and Connect pushes
        /// them onto every socket it creates.
        /// </summary>
        private bool _keepAlive;
        private bool _noDelay;
        private bool _outOfBandInline;
        private Proxy _proxy = new Proxy();
        private int _receiveBufferSize = 8192;
        private int _receiveTimeout = 3000;
        private IPEndPoint _remoteEndPoint;
        private bool _reuseAddress;
        private int _sendBufferSize = 8192;
        private int _sendTimeout = 3000;
        private ISynchronizeInvoke _synchronizingObject;
        private ConnectEventHandler _connect;
        private SegmentEventHandler _send;
        private SegmentEventHandler _receive;
		/// <summary>
		/// 是否已经连接
		/// </summary>
        private bool _isConnect;
		/// <summary>
		/// 是否关闭
		/// </summary>
        private bool _isClosing;
        private int _sendLength;
        /// <summary>
        /// Carries the flags from Send to the internal Write, which resets it to None after each
        /// send.
        /// </summary>
        private SocketFlags _socketFlags;
        /// <summary>
        /// 获取或设置是否自动接收
        /// </summary>
        public bool AutoReceive
        {
            get
            {
                // Automatic receiving is on exactly when the shared receive buffer exists.
                return this.buffer != null;
            }
            set
            {
                if (value)
                {
                    if (this.buffer == null)
                    {
                        this.buffer = new byte[8192];
                    }

                    if ((this.buffer != null) && this.Connected)
                    {
                        // Starts the receive chain at once when already connected; otherwise
                        // Connect starts it after the connection is made.
                        this.BeginReceive(this.buffer, 0, this.buffer.Length, SocketFlags.None, null);
                    }
                }
                else
                {
                    // Dropping the buffer stops the chain, because OnReceive re-arms only while
                    // the buffer is non-null; a receive already pending still completes and raises
                    // EndReceive.
                    this.buffer = null;
                }
            }
        }
        /// <summary>
        /// 获取可用的等待已读取的数据量
        /// </summary>
        public int Available
        {
            get
            {
                if (!this.Connected)
                {
                    // Reports 0 instead of touching the socket when the connected flag is off.
                    return 0;
                }
                return this._socket.Available;
            }
        }
        /// <summary>
        /// 获取或设置字符编码
        /// </summary>
        public string Charset
        {
            get
            {
                return this._encoding.WebName;
            }
            set
            {
                // GetEncoding throws for an unknown name before the field is assigned, so a bad
                // name leaves the current encoding in place.
                this._encoding = Encoding.GetEncoding(value);
                if (this._stream != null)
                {
                    // Keeps the stream's text encoding in step with this object, so Send(string)
                    // and the stream agree on how text is encoded.
                    this._stream.Encoding = this._encoding;
                }
            }
        }
        /// <summary>
        /// 获取是否连接
        /// </summary>
        public bool Connected
        {
            get
            {
                // The flag is set after a successful connect and cleared by Close, which also runs
                // when the server hangs up.
                return this._isConnect;
            }
        }
        /// <summary>
        /// 获取或设置连接超时限制
        /// </summary>
        public int ConnectTimeout
        {
            get
            {
                return this._connectTimeout;
            }
            set
            {
                this._connectTimeout = value;
            }
        }
        /// <summary>
        /// Takes an Encoding object directly, skipping the name lookup; the constructor uses it to
        /// hand the encoding to the new stream.
        /// </summary>
        internal Encoding Encoding
        {
            get
            {
                return this._encoding;
            }
            set
            {
                this._encoding = value;
                if (this._stream != null)
                {
                    this._stream.Encoding = value;
                }
            }
        }
        /// <summary>
        /// 获取或设置是否发送周期性的保持连接信号
        /// </summary>
        public bool KeepAlive
        {
            get
            {
                if (this._socket != null)
                {
                    // GetSocketOption returns an int here; any nonzero value converts to true.
                    return Convert.ToBoolean(this._socket.GetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive), CultureInfo.InvariantCulture);
                }
                return this._keepAlive;
            }
            set
            {
                // Storing first means the value survives until a later Connect creates a socket
                // and applies it.
                this._keepAlive = value;
                if (this._socket != null)
                {
                    // The bool becomes 1 or 0 before being passed as the option value.
                    this._socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.KeepAlive, Convert.ToInt32(Convert.ToByte(this._keepAlive, CultureInfo.InvariantCulture)));
                }
            }
        }
        /// <summary>
        /// 获取本地服务终结点
        /// </summary>
        public IPEndPoint LocalEndPoint
        {
            get
            {
                if (this.Connected)
                {
                    return (IPEndPoint)this._socket.LocalEndPoint;
                }
                return new IPEndPoint(0L, 0);
            }
        }
        /// <summary>
        /// 获取或设置Nagle数据聚集算法
        /// </summary>
        public bool NoDelay
        {
            get
            {
                if (this._socket != null)
                {
                    return Convert.ToBoolean(this._socket.GetSocketOption(SocketOptionLevel.Tcp, SocketOptionName.Debug), CultureInfo.InvariantCulture);
                }
                return this._noDelay;
            }
            set
            {
                this._noDelay = value;
                if (this._socket != null)
                {
                    this._socket.SetSocketOption(SocketOptionLevel.Tcp, SocketOptionName.Debug, Convert.ToInt32(Convert.ToByte(this._noDelay, CultureInfo.InvariantCulture)));
                }
            }
        }
        /// <summary>
        /// 获取或设置是否将带外数据置于普通数据之中
        /// </summary>
        public bool OutOfBandInline
        {
            get
            {
                if (this._socket != null)
                {
                    return Convert.ToBoolean(this._socket.GetSocketOption(SocketOptionLevel.Socket, SocketOptionName.OutOfBandInline), CultureInfo.InvariantCulture);
                }
                return this._outOfBandInline;
            }
            set
            {
                this._outOfBandInline = value;
                if (this._socket != null)
                {
                    this._socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.OutOfBandInline, Convert.ToInt32(Convert.ToByte(this._outOfBandInline, CultureInfo.InvariantCulture)));
                }
            }
        }
        /// <summary>
        /// 获取Proxy
        /// </summary>
        public Proxy Proxy
        {
            get
            {
                return this._proxy;
            }
        }
        /// <summary>
        /// 获取或设置接收缓冲区的大小
        /// </summary>
        public int ReceiveBufferSize
        {
            get
            {
                if (this._socket != null)
                {
                    return Convert.ToInt32(this._socket.GetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveBuffer));
                }
                return this._receiveBufferSize;
            }
            set
            {
                this._receiveBufferSize = value;
                // A size of 0 is stored but not applied, leaving the socket at its system default;
                // once a socket exists, the getter reports that live size rather than 0.
                if ((this._socket != null) && (this._receiveBufferSize != 0))
                {
                    this._socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveBuffer, this._receiveBufferSize);
                }
            }
        }
        /// <summary>
        /// 获取或设置以毫秒为单位的接收操作的超时限制
        /// </summary>
        public int ReceiveTimeout
        {
            get
            {
                if (this._socket != null)
                {
                    return Convert.ToInt32(this._socket.GetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout));
                }
                return this._receiveTimeout;
            }
            set
            {
                this._receiveTimeout = value;
                if (this._socket != null)
                {
                    // The value is in milliseconds and limits each blocking receive; a timeout
                    // reaches the internal Read as socket error 10060.
                    this._socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, this._receiveTimeout);
                }
            }
        }
        /// <summary>
        /// 获取远程终结点
        /// </summary>
        public IPEndPoint RemoteEndPoint
        {
            get
            {
                if (this.Connected)
                {
                    // Set by Connect only after the connection succeeded, so it never shows a
                    // half-made connection.
                    return this._remoteEndPoint;
                }
                return new IPEndPoint(0L, 0);
            }
        }
        /// <summary>
        /// 获取或设置是否绑定端口到地址
        /// </summary>
        public bool ReuseAddress
        {
            get
            {
                if (this._socket != null)
                {
                    return Convert.ToBoolean(this._socket.GetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress), CultureInfo.InvariantCulture);
                }
                return this._reuseAddress;
            }
            set
            {
                this._reuseAddress = value;
                if (this._socket != null)
                {
                    // Convert.ToInt32 maps true to 1 and false to 0 for the option value.
                    this._socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, Convert.ToInt32(this._reuseAddress));
                }
            }
        }
        /// <summary>
        /// 获取或设置发送缓冲区的大小
        /// </summary>
        public int SendBufferSize
        {
            get
            {
                if (this._socket != null)
                {
                    return Convert.ToInt32(this._socket.GetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendBuffer));
                }
                return this._sendBufferSize;
            }
            set
            {
                this._sendBufferSize = value;
                if (this._socket != null)
                {
                    // As with the receive buffer, 0 is kept in the field but never applied to the
                    // socket.
                    if (this._sendBufferSize != 0)
                    {
                        this._socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendBuffer, this._sendBufferSize);
                    }
                }
            }
        }
        /// <summary>
        /// 获取或设置以毫秒为单位的发送操作的超时限制
        /// </summary>
        public int SendTimeout
        {
            get
            {
                if (this._socket != null)
                {
                    return Convert.ToInt32(this._socket.GetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout));
                }
                return this._sendTimeout;
            }
            set
            {
                this._sendTimeout = value;
                if (this._socket != null)
                {
                    this._socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, this._sendTimeout);
                }
            }
        }
        /// <summary>
        /// 获取Socket
        /// </summary>
        public Socket Socket
        {
            get
            {
                // Exposes the live socket; a later Connect replaces it, so callers should not hold
                // on to the reference across reconnects.
                return this._socket;
            }
        }
        /// <summary>
        /// 获取或设置分段传输区起始到结束的字节数组流
        /// </summary>
        public SegmentedStream Stream
        {
            get
            {
                return this._stream;
            }
            set
            {
                // Replacing the stream redirects every later Send and Receive; the setter does not
                // apply this object's encoding to the new stream.
                this._stream = value;
            }
        }
        /// <summary>
        /// Occurs when a connect started by BeginConnect has ended.
        /// </summary>
        public event ConnectEventHandler EndConnect
        {
            // Handlers get an ExceptionEventArgs with the caller's state and the connect
            // exception, or no exception when it succeeded.
            add { this._connect += value; }
            remove { this._connect -= value; }
        }
        /// <summary>
        /// Occurs when a send started by BeginSend has ended.
        /// </summary>
        public event SegmentEventHandler EndSend
        {
            add { this._send += value; }
            remove { this._send -= value; }
        }
        /// <summary>
        /// Occurs when a receive started by BeginReceive, or by automatic receiving, has ended.
        /// </summary>
        public event SegmentEventHandler EndReceive
        {
            add { this._receive += value; }
            remove { this._receive -= value; }
        }
        /// <summary>
        /// 初始化Tcp类的新实例
        /// </summary>
        public Tcp()
        {
            // Reading Charset gives the web name of the default encoding; when that is
            // iso-2022-jp, the object switches to Shift_Jis before the stream is built, so the
            // stream starts with the final encoding.
            if (this.Charset == "iso-2022-jp")
            {
                this.Charset = "Shift_Jis";
            }
            // Creates the stream chain that Send and Receive rely on; the TcpStream holds this
            // object, so stream reads and writes land in the internal Read and Write below.
            this._stream = new SegmentedStream(new TcpStream(this), this.Encoding);
        }
        /// <summary>
        /// 开始异步建立远程主机连接的请求
        /// </summary>
        /// <param name="server">远程主机</param>
        /// <param name="serverPort">远程端口</param>
        /// <returns>异步结果</returns>
        public IAsyncResult BeginConnect(string server, int serverPort)
        {
            // With no local host and a port range of 0 to 0, Connect skips binding and the
            // operating system picks the local endpoint.
            return this.BeginConnect(server, serverPort, null, 0, 0, null);
        }
        /// <summary>
        /// 开始异步建立远程主机连接的请求
        /// </summary>
        /// <param name="server">远程主机</param>
        /// <param name="serverPort">远程端口</param>
        /// <param name="client">本地主机</param>
        /// <param name="clientPort">本地端口</param>
        /// <param name="state">用户对象</param>
        /// <returns>异步结果</returns>
        public IAsyncResult BeginConnect(string server, int serverPort, string client, int clientPort, object state)
        {
            // Passing the same port as minimum and maximum gives exactly one bind attempt on that
            // local port.
            return this.BeginConnect(server, serverPort, client, clientPort, clientPort, state);
        }
        /// <summary>
        /// 开始异步建立远程主机连接的请求
        /// </summary>
        /// <param name="server">远程主机</param>
        /// <param name="serverPort">远程端口</param>
        /// <param name="client">本地主机</param>
        /// <param name="clientPortMin">本地端口范围最小值</param>
        /// <param name="clientPortMax">本地端口范围最大值</param>
        /// <param name="state">用户对象</param>
        /// <returns>IAsyncResult</returns>
        public virtual IAsyncResult BeginConnect(string server, int serverPort, string client, int clientPortMin, int clientPortMax, object state)
        {
            Tcp.ConnectDelegate connectDelegate = new Tcp.ConnectDelegate(this.Connect);
            // Connect runs on a worker thread; OnConnect is the completion callback, and state
            // comes back to it as AsyncState.
            return connectDelegate.BeginInvoke(server, serverPort, client, clientPortMin, clientPortMax, new AsyncCallback(this.OnConnect), state);
        }
        private void OnConnect(IAsyncResult ar)
        {
            // EndInvoke rethrows any exception from Connect here on the callback thread; it is
            // passed on to the connect event with the caller's state.
            Exception exception = null;
            try
            {
                ((Tcp.ConnectDelegate)((System.Runtime.Remoting.Messaging.AsyncResult)ar).AsyncDelegate).EndInvoke(ar);
            }
            catch (Exception ex)
            {
                exception = ex;
            }
            ExceptionEventArgs e = new ExceptionEventArgs(ar.AsyncState, exception);
            if (this._connect != null)
            {
                // With a synchronizing object the handler is queued onto its thread and the method
                // returns at once, so the handler is not also run on the worker thread.
                if (this._synchronizingObject != null)
                {
                    this._synchronizingObject.BeginInvoke(this._connect, new object[]
						{
							this,
							e
						});
                    return;
                }
                this._connect(this, e);
            }
        }
        /// <summary>
        /// 连接到远程主机
        /// </summary>
        /// <param name="server">远程主机</param>
        /// <param name="serverPort">远程端口</param>
        public void Connect(string server, int serverPort)
        {
            // No local host and ports 0 to 0 means the socket is left unbound before connecting.
            this.Connect(server, serverPort, null, 0, 0);
        }
        /// <summary>
        /// 连接到远程主机
        /// </summary>
        /// <param name="server">远程主机</param>
        /// <param name="serverPort">远程端口</param>
        /// <param name="client">本地主机</param>
        /// <param name="clientPort">本地端口</param>
        public void Connect(string server, int serverPort, string client, int clientPort)
        {
            // One local port, used as both ends of the range.
            this.Connect(server, serverPort, client, clientPort, clientPort);
        }
        /// <summary>
        /// 连接到远程主机
        /// </summary>
        /// <param name="server">远程主机</param>
        /// <param name="serverPort">远程端口</param>
        /// <param name="client">本地主机</param>
        /// <param name="clientPortMin">本地端口范围最小值</param>
        /// <param name="clientPortMax">本地端口范围最大值</param>
        public virtual void Connect(string server, int serverPort, string client, int clientPortMin, int clientPortMax)
        {
            IPAddress iPAddress = null;
            // A null or empty client leaves the local address null, so binding happens only when a
            // non-zero port is asked for.
            if (!string.IsNullOrEmpty(client))
            {
                try
                {
                    iPAddress = IPAddress.Parse(client);
                }
                catch (FormatException)
                {
                    // When the host name resolves to several addresses, only the first IPv4 one
                    // is used, since the socket is IPv4, or the first one when there is none.
                    iPAddress = VALRIVIA.Framework.Util.NetworkUtils.GetHostAddress(client);
                }
            }
            IPAddress address = null;
            try
            {
                address = IPAddress.Parse(server);
            }
            catch (FormatException)
            {
                // The server is first tried as a literal IP address and only resolved as a host
                // name when parsing fails.
                address = VALRIVIA.Framework.Util.NetworkUtils.GetHostAddress(server);
            }
            // If this throws, the lines below are skipped, so the remote endpoint and connected
            // flag keep their earlier values.
            this.Connect(iPAddress,
                new IPEndPoint(address, serverPort), clientPortMin, clientPortMax);
            this._remoteEndPoint = new IPEndPoint(address, serverPort);
            this._isConnect = true;

            // Starts automatic receiving now if AutoReceive was turned on before connecting.
            if (this.buffer != null && this.Connected)
            {
                this.BeginReceive(this.buffer, 0, this.buffer.Length, SocketFlags.None, null);
            }
        }
        /// <summary>
        /// 连接到远程主机
        /// </summary>
        /// <param name="address">远程IP</param>
        /// <param name="remoteEP">远程终端</param>
        /// <param name="clientPortMin">本地端口范围最小值</param>
        /// <param name="clientPortMax">本地端口范围最大值</param>
        public void Connect(IPAddress address, IPEndPoint remoteEP, int clientPortMin, int clientPortMax)
        {
            // One timer serves all port attempts; its Elapsed handler closes this object, which
            // ends a Socket.Connect that is still blocking.
            System.Timers.Timer timer = new System.Timers.Timer();
            // Ports are tried from the highest down. For example, with a range of 5000 to 5002,
            // the loop binds 5002 first, then 5001, then 5000, moving on only when a port is
            // already in use.
            for (int port = clientPortMax; port >= clientPortMin; port--)
            {
                try
                {
                    // A fresh socket is needed on each attempt, because a socket whose bind or
                    // connect failed is not used again.
                    this._socket = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.IP);
                    // These self-assignments look like no-ops, but they go through the property
                    // setters and so apply the stored options to the new socket.
                    this.KeepAlive = this._keepAlive;
                    this.NoDelay = this._noDelay;
                    this.OutOfBandInline = this._outOfBandInline;
                    this.ReceiveBufferSize = this._receiveBufferSize;
                    this.ReceiveTimeout = this._receiveTimeout;
                    this.ReuseAddress = this._reuseAddress;
                    this.SendBufferSize = this._sendBufferSize;
                    this.SendTimeout = this._sendTimeout;
                    // A non-zero port with no local address binds that port on any address.
                    if (address != null || clientPortMax != 0)
                    {
                        try
                        {
                            // A null local address binds on any local address with the current
                            // port from the range.
                            this._socket.Bind(new IPEndPoint(address ?? IPAddress.Any, port));
                        }
                        catch (SocketException)
                        {
                            throw;
                        }
                    }
                    if (this._connectTimeout != 0)
                    {
                        // For example, a ConnectTimeout of 10000 gives an interval of 10000 ms, so
                        // Close runs if the connect has not finished within 10 seconds.
                        timer.Interval = (double)this._connectTimeout;
                        timer.Elapsed += new ElapsedEventHandler(this.ConnectTimerElapsed);
                        timer.Start();
                    }
                    // Blocks until the connection is made or fails; on success the break ends the
                    // port loop.
                    this._socket.Connect(remoteEP);
                    break;
                }
                catch (SocketException ex)
                {
                    // This branch reports 10060 (timed out) while the timer is still enabled, and
                    // 10004 (interrupted call) otherwise.
                    if (this._socket == null)
                    {
                        if (timer.Enabled)
                        {
                            throw new SocketException(10060);
                        }
                        throw new SocketException(10004);
                    }
                    else
                    {
                        // Only 10048 (address already in use) moves on to the next lower port, and
                        // only while ports remain; any other error, or a failure on the last port,
                        // goes to the caller.
                        if (ex.ErrorCode != 10048 || port == clientPortMin)
                        {
                            throw;
                        }
                    }
                }
                finally
                {
                    // Stops the timer after every attempt, whether it succeeded or failed, so it
                    // does not fire during a later attempt or after the connection is up.
                    timer.Stop();
                }
            }
        }
        private void ConnectTimerElapsed(object sender, ElapsedEventArgs e)
        {
            // Runs on a timer thread; closing the socket makes the blocking Connect call fail.
            this.Close();
        }
        /// <summary>
        /// 开始异步将数据发送的到远程主机
        /// </summary>
        /// <param name="buffer">缓冲区</param>
        /// <returns>异步结果</returns>
        public IAsyncResult BeginSend(byte[] buffer)
        {
            // Sends the whole buffer with no flags and no state; a null buffer throws here, before
            // any worker thread starts.
            return this.BeginSend(buffer, 0, buffer.Length, SocketFlags.None, null);
        }
        /// <summary>
        /// 开始异步将数据发送的到远程主机
        /// </summary>
        /// <param name="buffer">缓冲区</param>
        /// <param name="offset">偏移量</param>
        /// <param name="count">字节数</param>
        /// <param name="socketFlags">SocketFlags</param>
        /// <param name="state">用户对象</param>
        /// <returns>异步结果</returns>
        public IAsyncResult BeginSend(byte[] buffer, int offset, int count, SocketFlags socketFlags, object state)
        {
            Tcp.SendDelegate sendDelegate = new Tcp.SendDelegate(this.Send);
            // Send runs on a worker thread, and OnSend raises EndSend with the resulting segment
            // or the exception.
            return sendDelegate.BeginInvoke(buffer, offset, count, socketFlags, new AsyncCallback(this.OnSend), state);
        }
        private void OnSend(IAsyncResult ar)
        {
            // This only works for IAsyncResult values produced by delegate BeginInvoke, which is
            // what BeginSend returns. EndInvoke rethrows any exception from Send here on the
            // callback thread; it is passed on to the send event instead of a segment.
            Segment endpoint = null;
            Exception exception = null;
            try
            {
                endpoint = ((Tcp.SendDelegate)((System.Runtime.Remoting.Messaging.AsyncResult)ar).AsyncDelegate).EndInvoke(ar);
            }
            catch (Exception ex)
            {
                exception = ex;
            }
            // The state passed to BeginSend is forwarded unchanged into the event arguments.
            object asyncState = ar.AsyncState;
            if (this._send != null)
            {
                if (this._synchronizingObject != null)
                {
                    this._synchronizingObject.BeginInvoke(this._send, new object[]
						{
							this,
							new SegmentEventArgs(endpoint, exception, asyncState)
						});
                    return;
                }
                this._send(this, new SegmentEventArgs(endpoint, exception, asyncState));
            }
        }
        /// <summary>
        /// 将数据发送的到远程主机
        /// </summary>
        /// <param name="buffer">缓冲区</param>
        public Segment Send(string buffer)
        {
            // The text is encoded with the current Charset before sending, so both sides must
            // agree on that encoding.
            return this.Send(this._encoding.GetBytes(buffer));
        }
        /// <summary>
        /// 将数据发送的到远程主机
        /// </summary>
        /// <param name="buffer">缓冲区</param>
        public Segment Send(byte[] buffer)
        {
            return this.Send(buffer, 0, buffer.Length, SocketFlags.None);
        }
        /// <summary>
        /// 将数据发送的到远程主机
        /// </summary>
        /// <param name="buffer">缓冲区</param>
        /// <param name="offset">偏移量</param>
        /// <param name="count">字节数</param>
        /// <param name="socketFlags">SocketFlags</param>
        public Segment Send(byte[] buffer, int offset, int count, SocketFlags socketFlags)
        {
            // The flags must be stored before the stream write, because the internal Write reads
            // them from this field rather than as a parameter.
            this._socketFlags = socketFlags;
            this.Stream.Write(buffer, offset, count);
            // The returned segment describes the caller's own buffer range, not a count reported
            // by the socket.
            return new Segment(buffer, offset, count, true, this._encoding, socketFlags);
        }
        /// <summary>
        /// 开始异步接收远程主机发送的数据
        /// </summary>
        /// <param name="buffer">缓冲区</param>
        /// <returns>异步结果</returns>
        public IAsyncResult BeginReceive(byte[] buffer)
        {
            // Receives into the whole buffer with no flags and no state.
            return this.BeginReceive(buffer, 0, buffer.Length, SocketFlags.None, null);
        }
        /// <summary>
        /// 开始异步接收远程主机发送的数据
        /// </summary>
        /// <param name="buffer">缓冲区</param>
        /// <param name="offset">偏移量</param>
        /// <param name="count">字节数</param>
        /// <param name="socketFlags">SocketFlags</param>
        /// <param name="state">用户对象</param>
        /// <returns>异步结果</returns>
        public IAsyncResult BeginReceive(byte[] buffer, int offset, int count, SocketFlags socketFlags, object state)
        {
            Tcp.ReceiveDelegate receiveDelegate = new Tcp.ReceiveDelegate(this.Receive);
            // Receive runs on a worker thread; OnReceive raises EndReceive and, when automatic
            // receiving is on, starts the next receive.
            return receiveDelegate.BeginInvoke(buffer, offset, count, socketFlags, new AsyncCallback(this.OnReceive), state);
        }
        private void OnReceive(IAsyncResult ar)
        {
            // EndInvoke rethrows any exception from Receive (a reset connection, a timeout) here on
            // the callback thread; it is passed on to the receive event instead of a segment.
            Segment endpoint = null;
            Exception exception = null;
            try
            {
                endpoint = ((Tcp.ReceiveDelegate)((System.Runtime.Remoting.Messaging.AsyncResult)ar).AsyncDelegate).EndInvoke(ar);
            }
            catch (Exception ex)
            {
                exception = ex;
            }
            object asyncState = ar.AsyncState;
            if (this._receive != null)
            {
                if (this._synchronizingObject != null)
                {
                    this._synchronizingObject.BeginInvoke(this._receive, new object[]
						{
							this,
							new SegmentEventArgs(endpoint, exception, asyncState)
						});
                }
                else
                {
                    this._receive(this, new SegmentEventArgs(endpoint, exception, asyncState));
                }
            }
            // Re-arms even after a failed receive as long as the object is still connected. After
            // a timeout the connection stays open, so the chain simply tries again.
            if ((this.buffer != null) && this.Connected)
            {
                this.BeginReceive(this.buffer, 0, this.buffer.Length, SocketFlags.None, null);
            }
        }
        /// <summary>
        /// 接收远程主机发送的数据
        /// </summary>
        /// <returns>Segment</returns>
        public Segment Receive()
        {
            // The buffer size follows ReceiveBufferSize, which is the live socket value once a
            // socket exists.
            byte[] buffer = new byte[this.ReceiveBufferSize];
            return this.Receive(buffer);
        }
        /// <summary>
        /// 接收远程主机发送的数据
        /// </summary>
        /// <param name="buffer">数据缓冲区</param>
        /// <returns>Segment</returns>
        public Segment Receive(byte[] buffer)
        {
            return this.Receive(buffer, 0, buffer.Length, SocketFlags.None);
        }
        /// <summary>
        /// 接收远程主机发送的数据
        /// </summary>
        /// <param name="buffer">数据缓冲区</param>
        /// <param name="offset">偏移量</param>
        /// <param name="count">字节数</param>
        /// <param name="socketFlags">SocketFlags</param>
        /// <returns>Segment</returns>
        public Segment Receive(byte[] buffer, int offset, int count, SocketFlags socketFlags)
        {
            this._socketFlags = socketFlags;
            // The segment's length is the number of bytes actually read, which can be less than
            // count, and is 0 when the peer has closed the connection.
            return new Segment(buffer, offset, this.Stream.Read(buffer, offset, count), false, this._encoding, socketFlags);
        }
        /// <summary>
        /// 关闭本对象及相关操作
        /// </summary>
        public virtual void Close()
        {
            // Closes without changing the linger setting.
            this.Close(null);
        }
        /// <summary>
        /// 关闭本对象及相关操作
        /// </summary>
        /// <param name="linger">LingerOption</param>
        public void Close(LingerOption linger)
        {
            // Guards against re-entry: if closing the stream leads back here through
            // TcpStream.Close, the inner call returns at once instead of closing twice.
            if (this._isClosing)
            {
                return;
            }
            this._isClosing = true;
            if (this._socket != null)
            {
                if (linger != null)
                {
                    // Linger is applied before the socket closes, so it controls how the close
                    // treats data not yet sent.
                    this._socket.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Linger, linger);
                }
                if (this._stream != null)
                {
                    try
                    {
                        // Any failure while closing the stream is swallowed so that the socket is
                        // still closed and the flag cleared.
                        this._stream.Close();
                    }
                    catch (Exception)
                    {
                    }
                }
                lock (this)
                {
                    // The socket close and the flag update happen together under a lock on this
                    // object.
                    this._socket.Close();
                    this._isConnect = false;
                }
            }
            // Resetting the guard lets the same object be connected and closed again later.
            this._isClosing = false;
        }
        internal int Read(byte[] buffer, int offset, int size)
        {
            // TcpStream.Read comes through this overload, so socket reads made through the stream
            // always use no flags.
            this._socketFlags = SocketFlags.None;
            return this.Read(buffer, offset, size, this._socketFlags);
        }
        internal int Read(byte[] buffer, int offset, int size, SocketFlags socketFlags)
        {
            try
            {
                // Blocks until data arrives or ReceiveTimeout expires.
                int num = this._socket.Receive(buffer, offset, size, socketFlags);
                if (num == 0)
                {
                    // A zero-byte read means the peer closed its side, so the stream is closed and
                    // 0 is returned, which marks the end of data.
                    this._stream.Close();
                }
                return num;
            }
            catch (SocketException ex)
            {
                if (this._socket != null)
                {
                    // A timeout (10060) leaves the connection open so the caller can try again;
                    // any other socket error closes it before the exception is rethrown. Mono
                    // reports a receive timeout as WouldBlock (10035), rethrown as 10060 for the
                    // callers that handle the timeout.
                    if (ex.ErrorCode == 10060 || ex.ErrorCode == 10035)
                    {
                        this._socket.Blocking = true;
                        if (ex.ErrorCode == 10035)
                        {
                            throw new SocketException(10060);
                        }
                    }
                    else
                    {
                        this._stream.Close();
                    }
                    throw;
                }
                // Without a socket the error is not rethrown and the read reports 0 bytes.
                return 0;
            }
        }
        internal void Write(byte[] buffer, int offset, int size)
        {
            try
            {
                // Uses the flags Send stored, then resets them so that a later write with no Send
                // in front starts from None.
                this._sendLength = this._socket.Send(buffer, offset, size, this._socketFlags);
                this._socketFlags = SocketFlags.None;
            }
            catch (Exception)
            {
                // Closes only when the socket reports it is no longer connected; in either case
                // the caller gets an InvalidOperationException carrying no inner exception.
                if (this.Socket != null && !this.Socket.Connected)
                {
                    this.Close();
                }
                throw new InvalidOperationException();
            }
        }
        /// <summary>
        /// These signatures match the Connect, Receive and Send overloads, so the Begin methods can
        /// run them with BeginInvoke and the completion callbacks can finish them with EndInvoke.
        /// </summary>
        private delegate void ConnectDelegate(string server, int serverPort, string client, int clientPortMin, int clientPortMax);
        private delegate Segment ReceiveDelegate(byte[] buffer, int offset, int count, SocketFlags socketFlags);
        private delegate Segment SendDelegate(byte[] buffer, int offset, int count, SocketFlags socketFlags);
    }
    /// <summary>
    /// 跨平台Tcp Socket操作类
    /// 提供了用于网络访问的数据Stream
    /// </summary>
    public class TcpStream : EnhancedStream
    {
        /// <summary>
        /// Every member forwards to this owning Tcp, so the stream holds no buffer or state of its
        /// own.
        /// </summary>
        private Tcp _tcp;
        /// <summary>
        /// 可用字节数
        /// </summary>
        public virtual int Available
        {
            get
            {
                // Reports 0 when the owning Tcp is not connected.
                return this._tcp.Available;
            }
        }
        /// <summary>
        /// 可读标志
        /// </summary>
        public override bool CanRead
        {
            // This checks the live Socket.Connected, unlike Tcp.Connected, which reads the flag
            // that connect sets and Close clears.
            get { return (this._tcp.Socket != null && this._tcp.Socket.Connected); }
        }
        /// <summary>
        /// 可写标志
        /// </summary>
        public override bool CanWrite
        {
            get { return (this._tcp.Socket != null && this._tcp.Socket.Connected); }
        }
        /// <summary>
        /// 构造函数
        /// </summary>
        /// <param name="tcp">Tcp</param>
        public TcpStream(Tcp tcp)
        {
            // The Tcp constructor creates one of these for itself, which ties the stream to
            // exactly one connection object.
            this._tcp = tcp;
        }
        /// <summary>
        /// 关闭TCP数据流
        /// </summary>
        public override void Close()
        {
            // Closing the stream closes the whole Tcp object, including its socket and connected
            // flag.
            this._tcp.Close();
        }
        /// <summary>
        /// 从TCP数据流读取字节
        /// </summary>
        /// <param name="buffer">数据缓冲区</param>
        /// <param name="offset">偏移量</param>
        /// <param name="size">字节数</param>
        public override int Read(byte[] buffer, int offset, int size)
        {
            // Reads with no socket flags; 0 means the peer closed, and most socket errors close
            // the connection before being rethrown.
            return this._tcp.Read(buffer, offset, size);
        }
        /// <summary>
        /// 写数据到TCP数据流
        /// </summary>
        /// <param name="buffer">数据缓冲区</param>
        /// <param name="offset">偏移量</param>
        /// <param name="size">字节数</param>
        public override void Write(byte[] buffer, int offset, int size)
        {
            // Uses the flags the last Send stored, and any failure surfaces as an
            // InvalidOperationException.
            this._tcp.Write(buffer, offset, size);
        }
    }
}
