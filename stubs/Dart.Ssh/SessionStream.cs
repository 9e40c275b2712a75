// Stand-in for the Dart.Ssh library, which no registry serves: it hands on to SSH.NET (Renci.SshNet).
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading;
using Renci.SshNet;
using Renci.SshNet.Common;

namespace Dart.Ssh
{
	/// <summary>
	/// The input and output of a shell started by <see cref="Ssh.StartShell"/>. Reads wait up to
	/// <see cref="ReadTimeout"/> for data and throw <see cref="TimeoutException"/> when none comes.
	/// </summary>
	public class SessionStream : Stream
	{
		private readonly ShellStream _shell;
		private readonly Encoding _encoding;
		private readonly AutoResetEvent _dataReceived = new AutoResetEvent(false);
		private readonly List<byte> _pending = new List<byte>();
		private Exception _error;
		private int _readTimeout = Timeout.Infinite;

		internal SessionStream(ShellStream shell, Encoding encoding)
		{
			_shell = shell;
			_encoding = encoding;
			_shell.DataReceived += OnDataReceived;
			_shell.ErrorOccurred += OnErrorOccurred;
		}

		public override bool CanRead { get { return true; } }

		public override bool CanSeek { get { return false; } }

		public override bool CanWrite { get { return true; } }

		public override bool CanTimeout { get { return true; } }

		/// <summary>
		/// How long a read waits for data, in milliseconds; <see cref="Timeout.Infinite"/> waits without limit.
		/// </summary>
		public override int ReadTimeout
		{
			get { return _readTimeout; }
			set { _readTimeout = value; }
		}

		public override long Length { get { throw new NotSupportedException(); } }

		public override long Position
		{
			get { throw new NotSupportedException(); }
			set { throw new NotSupportedException(); }
		}

		/// <summary>
		/// Reads until <paramref name="delimiter"/> has arrived and returns the text up to and including it; what came
		/// after it stays for the next read.
		/// </summary>
		/// <param name="delimiter">The text that ends the read.</param>
		/// <param name="other">The callers pass an empty string; the stand-in supports no other value.</param>
		public string Read(string delimiter, string other)
		{
			if (!string.IsNullOrEmpty(other))
			{
				throw new NotSupportedException("The Dart.Ssh stand-in reads only up to a single delimiter.");
			}
			byte[] marker = _encoding.GetBytes(delimiter);
			DateTime deadline = Deadline();
			while (true)
			{
				int index = IndexOf(marker);
				if (index >= 0)
				{
					int length = index + marker.Length;
					string text = _encoding.GetString(_pending.GetRange(0, length).ToArray());
					_pending.RemoveRange(0, length);
					return text;
				}
				Fill(deadline);
			}
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			if (count == 0)
			{
				return 0;
			}
			if (_pending.Count == 0)
			{
				Fill(Deadline());
			}
			int length = Math.Min(count, _pending.Count);
			_pending.CopyTo(0, buffer, offset, length);
			_pending.RemoveRange(0, length);
			return length;
		}

		/// <summary>
		/// Sends text to the shell as it is; no line ending is added.
		/// </summary>
		public void Write(string text)
		{
			byte[] bytes = _encoding.GetBytes(text);
			Write(bytes, 0, bytes.Length);
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
			_shell.Write(buffer, offset, count);
			_shell.Flush();
		}

		public override void Flush()
		{
			_shell.Flush();
		}

		public override long Seek(long offset, SeekOrigin origin)
		{
			throw new NotSupportedException();
		}

		public override void SetLength(long value)
		{
			throw new NotSupportedException();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				_shell.DataReceived -= OnDataReceived;
				_shell.ErrorOccurred -= OnErrorOccurred;
				_shell.Dispose();
				_dataReceived.Close();
			}
			base.Dispose(disposing);
		}

		private DateTime Deadline()
		{
			return _readTimeout < 0 ? DateTime.MaxValue : DateTime.UtcNow.AddMilliseconds(_readTimeout);
		}

		/// <summary>
		/// Moves what the shell has received into the pending bytes, waiting until at least one byte came or the
		/// deadline passed.
		/// </summary>
		private void Fill(DateTime deadline)
		{
			byte[] chunk = new byte[4096];
			while (true)
			{
				int count = _shell.Read(chunk, 0, chunk.Length);
				if (count > 0)
				{
					for (int i = 0; i < count; i++)
					{
						_pending.Add(chunk[i]);
					}
					return;
				}
				if (_error != null)
				{
					throw new IOException("The SSH session failed.", _error);
				}
				TimeSpan left = deadline - DateTime.UtcNow;
				if (left <= TimeSpan.Zero)
				{
					throw new TimeoutException(string.Format("No data from the shell within {0} ms.", _readTimeout));
				}
				// The wait is capped so that data whose signal was missed is still picked up.
				_dataReceived.WaitOne(left < TimeSpan.FromSeconds(1) ? left : TimeSpan.FromSeconds(1));
			}
		}

		private int IndexOf(byte[] marker)
		{
			for (int start = 0; start + marker.Length <= _pending.Count; start++)
			{
				int i = 0;
				while (i < marker.Length && _pending[start + i] == marker[i])
				{
					i++;
				}
				if (i == marker.Length)
				{
					return start;
				}
			}
			return -1;
		}

		private void OnDataReceived(object sender, ShellDataEventArgs e)
		{
			_dataReceived.Set();
		}

		private void OnErrorOccurred(object sender, ExceptionEventArgs e)
		{
			_error = e.Exception;
			_dataReceived.Set();
		}
	}
}
