// Stand-in for the Dart.Ssh library, which no registry serves: it hands on to SSH.NET (Renci.SshNet).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Renci.SshNet;
using Renci.SshNet.Common;
using Renci.SshNet.Sftp;

namespace Dart.Ssh
{
	/// <summary>
	/// An SFTP client. Relative remote paths are taken from <see cref="WorkingDirectory"/>.
	/// </summary>
	public class Sftp : SessionBase
	{
		/// <summary>
		/// The remote working directory.
		/// </summary>
		public string WorkingDirectory
		{
			get { return Client.WorkingDirectory; }
		}

		private SftpClient Client
		{
			get { return GetClient<SftpClient>(); }
		}

		/// <summary>
		/// Connects to <see cref="SessionBase.Connection"/>'s endpoint, waiting at most <paramref name="timeout"/>
		/// milliseconds; the SSH session opened by Authenticate gets the same timeout.
		/// </summary>
		public void Connect(int timeout)
		{
			ConnectCore(timeout);
		}

		/// <summary>
		/// Stops a Connect still running on another thread and drops the session.
		/// </summary>
		public void Abort()
		{
			Close();
		}

		public void ChangeWorkingDirectory(string path)
		{
			Client.ChangeDirectory(path);
		}

		/// <summary>
		/// Deletes a remote file.
		/// </summary>
		public void Remove(string path)
		{
			Client.DeleteFile(path);
		}

		/// <summary>
		/// Removes a remote directory and returns its full path. A directory that still holds entries is left in place
		/// and an empty string is returned; other failures throw.
		/// </summary>
		public string RemoveDirectory(string path)
		{
			SftpClient client = Client;
			try
			{
				client.DeleteDirectory(path);
			}
			catch (SshException)
			{
				bool holdsEntries;
				try
				{
					holdsEntries = client.ListDirectory(path).Any(entry => entry.Name != "." && entry.Name != "..");
				}
				catch (SshException)
				{
					holdsEntries = false;
				}
				if (holdsEntries)
				{
					return string.Empty;
				}
				throw;
			}
			return path.StartsWith("/") ? path : client.WorkingDirectory.TrimEnd('/') + "/" + path;
		}

		/// <summary>
		/// Creates a remote directory with the permission bits of <paramref name="permissions"/> (e.g. octal 755).
		/// </summary>
		public void CreateDirectory(string path, int permissions)
		{
			SftpClient client = Client;
			client.CreateDirectory(path);
			// SSH.NET takes the mode as the decimal number that reads like the octal one: 755 for rwxr-xr-x.
			client.ChangePermissions(path, short.Parse(Convert.ToString(permissions & Convert.ToInt32("777", 8), 8), CultureInfo.InvariantCulture));
		}

		/// <summary>
		/// The attributes of a remote path.
		/// </summary>
		/// <param name="path">The remote path.</param>
		/// <param name="followLinks">The callers pass <c>false</c>: a symbolic link's own attributes are returned. The
		/// stand-in supports no other value.</param>
		public SftpAttributes GetAttributes(string path, bool followLinks)
		{
			if (followLinks)
			{
				throw new NotSupportedException("The Dart.Ssh stand-in returns a link's own attributes only.");
			}
			return new SftpAttributes(Mode(Client.GetAttributes(path)));
		}

		/// <summary>
		/// Lists a remote directory, "." and ".." included where the server sends them.
		/// </summary>
		public List<ListEntry> List(string path)
		{
			List<ListEntry> entries = new List<ListEntry>();
			foreach (ISftpFile file in Client.ListDirectory(path))
			{
				entries.Add(new ListEntry(file.Name, LongEntry(file)));
			}
			return entries;
		}

		/// <summary>
		/// Downloads a remote file to a local file.
		/// </summary>
		public void Get(string remotePath, string localPath, CopyMode mode)
		{
			SftpClient client = Client;
			using (FileStream local = new FileStream(localPath, FileMode.Create, FileAccess.Write))
			{
				client.DownloadFile(remotePath, local);
			}
		}

		/// <summary>
		/// Opens a remote file for writing from <paramref name="offset"/>; with 0 the file is created or emptied first.
		/// The caller disposes the stream to finish the upload.
		/// </summary>
		public Stream Put(string remotePath, long offset)
		{
			SftpFileStream stream = Client.Open(remotePath, offset == 0 ? FileMode.Create : FileMode.OpenOrCreate, FileAccess.Write);
			if (offset != 0)
			{
				stream.Seek(offset, SeekOrigin.Begin);
			}
			return stream;
		}

		protected override BaseClient CreateClient(ConnectionInfo info)
		{
			return new SftpClient(info);
		}

		/// <summary>
		/// The Unix mode (type and permission bits) that SSH.NET's attributes describe.
		/// </summary>
		private static int Mode(SftpFileAttributes a)
		{
			int type = a.IsDirectory ? 0x4000 : a.IsSymbolicLink ? 0xA000 : a.IsRegularFile ? 0x8000 : a.IsSocket ? 0xC000
				: a.IsBlockDevice ? 0x6000 : a.IsCharacterDevice ? 0x2000 : a.IsNamedPipe ? 0x1000 : 0;
			bool[] bits = { a.OthersCanExecute, a.OthersCanWrite, a.OthersCanRead, a.GroupCanExecute, a.GroupCanWrite, a.GroupCanRead,
				a.OwnerCanExecute, a.OwnerCanWrite, a.OwnerCanRead };
			int mode = type;
			for (int i = 0; i < bits.Length; i++)
			{
				if (bits[i])
				{
					mode |= 1 << i;
				}
			}
			return mode;
		}

		/// <summary>
		/// The entry as a line of <c>ls -l</c>: type and permissions, link count, owner and group ids, size, date and name.
		/// </summary>
		private static string LongEntry(ISftpFile file)
		{
			int mode = Mode(file.Attributes);
			char type = file.IsDirectory ? 'd' : file.IsSymbolicLink ? 'l' : file.IsSocket ? 's' : file.IsBlockDevice ? 'b'
				: file.IsCharacterDevice ? 'c' : file.IsNamedPipe ? 'p' : '-';
			char[] text = (type + "rwxrwxrwx").ToCharArray();
			for (int i = 0; i < 9; i++)
			{
				if ((mode & (1 << (8 - i))) == 0)
				{
					text[i + 1] = '-';
				}
			}
			DateTime time = file.LastWriteTime;
			// Like ls: the time of day for the last six months, the year for anything older or in the future.
			string date = time > DateTime.Now.AddMonths(-6) && time <= DateTime.Now
				? time.ToString("MMM d HH:mm", CultureInfo.InvariantCulture)
				: time.ToString("MMM d yyyy", CultureInfo.InvariantCulture);
			return string.Format(CultureInfo.InvariantCulture, "{0} {1,4} {2,-8} {3,-8} {4,8} {5} {6}",
				new string(text), 1, file.UserId, file.GroupId, file.Length, date, file.Name);
		}
	}
}
