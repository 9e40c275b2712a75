namespace VALRIVIA.Framework.Net.Ftp
{
	using System;
	using System.IO;

	/// <summary>
	/// One file of a transfer or delete: where it is locally (a file or a stream), its remote name,
	/// its length, the bytes moved and the outcome.
	/// </summary>
	public class FtpFile
	{
		private Stream _localStream;
		private string _localFileName;
		private string _remoteFileName;
		private long _length;
		private long _count;
		private FtpFileStatus _status;

		/// <summary>
		/// Gets the local file, or null when the file is held in <see cref="LocalStream"/> or was
		/// deleted.
		/// </summary>
		public string LocalFileName
		{
			get { return _localFileName; }
		}

		/// <summary>
		/// Gets the remote file name, with its path when one was given or listed.
		/// </summary>
		public string RemoteFileName
		{
			get { return _remoteFileName; }
		}

		/// <summary>
		/// Gets the local stream, or null for a local file or a delete. A stream the client
		/// created for a download is positioned at its start.
		/// </summary>
		public Stream LocalStream
		{
			get { return _localStream; }
		}

		/// <summary>
		/// Gets the length of the file in bytes.
		/// </summary>
		public long Length
		{
			get { return _length; }
		}

		/// <summary>
		/// Gets the number of bytes transferred; 0 for a delete.
		/// </summary>
		public long Count
		{
			get { return _count; }
		}

		/// <summary>
		/// Gets the outcome.
		/// </summary>
		public FtpFileStatus Status
		{
			get { return _status; }
		}

		/// <summary>
		/// Describes a stream and the remote file it belongs to. Length and Count are the length of
		/// a seekable stream, otherwise 0; the status is <see cref="FtpFileStatus.NewFile"/>.
		/// </summary>
		/// <param name="localStream">The local stream, or null.</param>
		/// <param name="remoteFileName">The remote file name, or null.</param>
		public FtpFile(Stream localStream, string remoteFileName)
			: this(localStream, null, remoteFileName, GetLength(localStream), GetLength(localStream), FtpFileStatus.NewFile)
		{
		}

		/// <summary>
		/// Describes a transfer between a local file and a remote file.
		/// </summary>
		internal FtpFile(string localFileName, string remoteFileName, long length, long count, FtpFileStatus status)
			: this(null, localFileName, remoteFileName, length, count, status)
		{
		}

		/// <summary>
		/// Describes a deleted remote file or directory.
		/// </summary>
		internal FtpFile(string remoteFileName, FtpFileStatus status)
			: this(null, null, remoteFileName, 0, 0, status)
		{
		}

		internal FtpFile(Stream localStream, string localFileName, string remoteFileName, long length, long count, FtpFileStatus status)
		{
			_localStream = localStream;
			_localFileName = localFileName;
			_remoteFileName = remoteFileName;
			_length = length;
			_count = count;
			_status = status;
		}

		private static long GetLength(Stream stream)
		{
			return (stream != null && stream.CanSeek) ? stream.Length : 0;
		}
	}
}
