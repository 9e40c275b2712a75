/*
 * Drives the FTP client against the server fixture, checking uploads, downloads, listings, pattern
 * transfers over subdirectories, deletes and reply codes by comparing the client's results with
 * files under the server root. Each test gets a new client and its own temporary local folder, and
 * Dispose closes the client and deletes that folder. The last test parses a fixed listing text
 * without any server.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using VALRIVIA.Framework.Net;
using VALRIVIA.Framework.Net.Ftp;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	public class FtpClientTests : IClassFixture<VsftpdFixture>, IDisposable
	{
		private readonly VsftpdFixture _server;
		private readonly FtpClient _client;
		private readonly string _local;

		public FtpClientTests(VsftpdFixture server)
		{
			_server = server;
			_client = new FtpClient
			{
				Server = server.Server,
				Username = VsftpdFixture.User,
				Password = VsftpdFixture.Password,
				Timeout = 10000,
				FileType = FileType.Ascii,
			};
			_local = Path.Combine(Path.GetTempPath(), "ftp-local-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(_local);
		}

		public void Dispose()
		{
			_client.Close();
			Directory.Delete(_local, true);
		}

		private string Local(string relativePath, string content)
		{
			string path = Path.Combine(_local, relativePath);
			// Creating the parent first lets relative paths such as up/sub/c.csv be written in one
			// call.
			Directory.CreateDirectory(Path.GetDirectoryName(path));
			File.WriteAllText(path, content);
			return path;
		}

		[Fact]
		public void PutUploadsALocalFile()
		{
			FtpFile sent = _client.Put(Local("a.txt", "hello"), "/put-a.txt");

			Assert.Equal(FtpFileStatus.TransferComplete, sent.Status);
			// Count is 5, the bytes of hello, matching the file the server root then holds.
			Assert.Equal(5, sent.Count);
			Assert.Equal("hello", File.ReadAllText(Path.Combine(_server.Root, "put-a.txt")));
		}

		[Fact]
		public void ListReadsTheLongListingAndKeepsTheMatchingEntries()
		{
			_server.Seed("list/b.log", "12345");
			_server.Seed("list/sub/c.txt", "");

			Listing all = _client.List("*", "/list", true);
			ListEntry file = all.Cast<ListEntry>().Single(e => e.Name == "b.log");
			Assert.Equal(EntryType.File, file.Type);
			Assert.Equal(5, file.Size);
			// Path holds the listed directory, not the entry's own path.
			Assert.Equal("/list", file.Path);
			DateTime stamp;
			// The stamp must read as month, day and time, the form a long listing uses for recent
			// files; the text itself is the failure message.
			Assert.True(DateTime.TryParseExact(file.TimeStamp, "MMM d HH:mm", DateTimeFormatInfo.InvariantInfo, DateTimeStyles.None, out stamp), file.TimeStamp);
			Assert.Equal(EntryType.Directory, all.Cast<ListEntry>().Single(e => e.Name == "sub").Type);

			// The pattern *.LOG still selects b.log, so matching ignores case, and the pattern may
			// also carry the directory as its path.
			Assert.Equal(new[] { "b.log" }, _client.List("*.LOG", "/list", true).Cast<ListEntry>().Select(e => e.Name));
			Assert.Equal(new[] { "b.log" }, _client.List("/list/*.log", true).Cast<ListEntry>().Select(e => e.Name));
		}

		[Fact]
		public void GetDownloadsARemoteFile()
		{
			_server.Seed("get/c.bin", "data");
			string local = Path.Combine(_local, "c.bin");

			FtpFile received = _client.Get("/get/c.bin", local);

			Assert.Equal(FtpFileStatus.TransferComplete, received.Status);
			Assert.Equal(4, received.Length);
			Assert.Equal("data", File.ReadAllText(local));
		}

		[Fact]
		public void GetWithAPatternTakesTheMatchingFilesOfAllSubdirectories()
		{
			_server.Seed("tree/a.csv", "1");
			_server.Seed("tree/b.txt", "2");
			_server.Seed("tree/sub/c.csv", "3");

			// b.txt is left out by the pattern while sub/c.csv is taken, and the local copies keep
			// the remote layout under a tree folder.
			FtpFile[] files = _client.Get("/tree", "*.csv", _local, true, false);
			Assert.Equal(2, files.Length);
			Assert.Equal("1", File.ReadAllText(Path.Combine(_local, "tree", "a.csv")));
			Assert.Equal("3", File.ReadAllText(Path.Combine(_local, "tree", "sub", "c.csv")));
			Assert.False(File.Exists(Path.Combine(_local, "tree", "b.txt")));

			// Without a local folder the files stay in memory: each is marked Update and its
			// contents are read from LocalStream.
			FtpFile[] memory = _client.Get("/tree", "*.csv", true);
			Assert.Equal(new[] { "/tree/a.csv", "/tree/sub/c.csv" }, memory.Select(f => f.RemoteFileName).OrderBy(n => n));
			Assert.All(memory, f => Assert.Equal(FtpFileStatus.Update, f.Status));
			Assert.Equal("3", new StreamReader(memory.Single(f => f.RemoteFileName.EndsWith("c.csv")).LocalStream).ReadToEnd());
		}

		[Fact]
		public void PutWithAPatternSendsTheMatchingFilesOfAllSubdirectories()
		{
			string root = Path.GetDirectoryName(Local("up/a.csv", "1"));
			Local("up/b.txt", "2");
			Local("up/sub/c.csv", "3");
			// Only the remote target directory is made here; sub comes into being through the
			// transfer, since c.csv arrives under up/sub.
			_client.Invoke(FtpCommand.Mkd, "/up");

			FtpFile[] files = _client.Put(root, "*.csv", "/up", true, false);

			Assert.Equal(2, files.Length);
			Assert.Equal("1", File.ReadAllText(Path.Combine(_server.Root, "up", "a.csv")));
			Assert.Equal("3", File.ReadAllText(Path.Combine(_server.Root, "up", "sub", "c.csv")));
			Assert.False(File.Exists(Path.Combine(_server.Root, "up", "b.txt")));
		}

		[Fact]
		public void DeleteRemovesTheMatchingFilesAndTheEmptiedSubdirectories()
		{
			_server.Seed("del/a.tmp", "");
			_server.Seed("del/keep.txt", "");
			_server.Seed("del/sub/b.tmp", "");
			string root = Path.Combine(_server.Root, "del");

			FtpFile[] deleted = _client.Delete("/del", "*.tmp", true, true);

			// The result lists the emptied directory /del/sub beside the deleted files, sorted by
			// name, and only keep.txt survives in the server folder.
			Assert.Equal(new[] { "/del/a.tmp", "/del/sub", "/del/sub/b.tmp" }, deleted.Select(f => f.RemoteFileName).OrderBy(n => n));
			Assert.Equal(new[] { Path.Combine(root, "keep.txt") }, Directory.GetFileSystemEntries(root));
		}

		[Fact]
		public void ErrorRepliesKeepTheirCode()
		{
			string local = Path.Combine(_local, "missing.txt");
			ProtocolException missing = Assert.Throws<ProtocolException>(() => _client.Get("/missing.txt", local));
			Assert.StartsWith("550", missing.Message);
			Assert.False(File.Exists(local));

			// With the last argument false, a 550 reply comes back in the response instead of
			// being thrown, and the client stays usable for the next command.
			Assert.Equal(550, _client.Invoke(FtpCommand.ChangeDir, "/nowhere", false).Response.Code);
			Assert.Equal(250, _client.Invoke(FtpCommand.CWD, "/", false).Response.Code);
		}

		[Fact]
		public void ListingParsesUnixAndDosLines()
		{
			string text =
				"total 8\r\n" +
				"-rw-r--r--    1 root     root         1234 Nov  1 18:27 version.txt\r\n" +
				"drwxr-xr-x    2 root     root         4096 Dec  2  2013 logs\r\n" +
				"lrwxrwxrwx 1 root 11 Jan 10 09:05 current -> logs\r\n" +
				"03-05-19  02:20PM                  512 setting.ini\r\n" +
				"03-05-19  02:21PM       <DIR>          data\r\n";
			// built the way 001 DartSftpClient builds it, through the non-public constructor
			Listing listing = (Listing)Activator.CreateInstance(typeof(Listing), BindingFlags.Instance | BindingFlags.NonPublic, null, new object[] { text, "/rom", true }, null);

			// The total line yields no entry, so five listed lines give five entries.
			Assert.Equal(5, listing.Count);
			Assert.Equal(new object[] { "version.txt", EntryType.File, 1234L, "Nov 1 18:27" }, new object[] { listing[0].Name, listing[0].Type, listing[0].Size, listing[0].TimeStamp });
			// A year in place of a time is kept as the stamp; runs of spaces inside the stamp
			// collapse to one.
			Assert.Equal(new object[] { "logs", EntryType.Dir, "Dec 2 2013" }, new object[] { listing[1].Name, listing[1].Type, listing[1].TimeStamp });
			// The symbolic link line, which lacks the group column, parses to the name before the
			// arrow with type Unknown.
			Assert.Equal(new object[] { "current", EntryType.Unknown }, new object[] { listing[2].Name, listing[2].Type });
			Assert.Equal(new object[] { "setting.ini", EntryType.File, 512L, "03-05-19 02:20PM" }, new object[] { listing[3].Name, listing[3].Type, listing[3].Size, listing[3].TimeStamp });
			// DOS lines mark directories with <DIR>, giving Directory where the Unix line gave
			// Dir.
			Assert.Equal(new object[] { "data", EntryType.Directory }, new object[] { listing[4].Name, listing[4].Type });
			Assert.Equal("/rom", listing[4].Path);
		}
	}
}
