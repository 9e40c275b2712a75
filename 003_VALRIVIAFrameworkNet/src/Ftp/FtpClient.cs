namespace VALRIVIA.Framework.Net.Ftp
{
	using System;
	using System.Collections.Generic;
	using System.Globalization;
	using System.IO;
	using System.Net.Sockets;
	using System.Text;
	using System.Text.RegularExpressions;

	/// <summary>
	/// FTP client (RFC 959) over <see cref="Tcp"/>. Each command that needs a session logs in
	/// first when no session is open. Data moves over passive connections. A reply of 400 or
	/// more becomes a <see cref="ProtocolException"/> whose message is the reply line, so it
	/// begins with the reply code ("550 ...").
	/// </summary>
	public class FtpClient
	{
		private const int DefaultPort = 21;

		private string _server = string.Empty;
		private string _username = string.Empty;
		private string _password = string.Empty;
		private Encoding _encoding = Encoding.Default;
		private int _timeout = 30000;
		private FileType _fileType = FileType.Image;
		private Tcp _control;
		private bool _loggedIn;
		private string _sentType;

		/// <summary>
		/// Gets or sets the server: a host name or address, optionally followed by ":port"
		/// (default 21).
		/// </summary>
		public string Server
		{
			get { return _server; }
			set { _server = value ?? string.Empty; }
		}

		/// <summary>
		/// Gets or sets the user name sent with USER.
		/// </summary>
		public string Username
		{
			get { return _username; }
			set { _username = value ?? string.Empty; }
		}

		/// <summary>
		/// Gets or sets the password sent with PASS.
		/// </summary>
		public string Password
		{
			get { return _password; }
			set { _password = value ?? string.Empty; }
		}

		/// <summary>
		/// Gets or sets the character set of command lines, replies and listings.
		/// </summary>
		public string Charset
		{
			get { return _encoding.WebName; }
			set
			{
				_encoding = Encoding.GetEncoding(value);
				if (_control != null)
					_control.Encoding = _encoding;
			}
		}

		/// <summary>
		/// Gets or sets the time in milliseconds that a connect, a send or a receive may take.
		/// </summary>
		public int Timeout
		{
			get { return _timeout; }
			set { _timeout = value; }
		}

		/// <summary>
		/// Gets or sets the representation type of the transfers that follow.
		/// </summary>
		public FileType FileType
		{
			get { return _fileType; }
			set { _fileType = value; }
		}

		/// <summary>
		/// Gets whether a session is logged in and its control connection is open.
		/// </summary>
		public bool Connected
		{
			get { return _loggedIn && _control != null && _control.Socket != null && _control.Socket.Connected; }
		}

		/// <summary>
		/// Sends a command and returns the server's final reply; an error reply is thrown.
		/// </summary>
		public Invoke Invoke(FtpCommand command)
		{
			return Invoke(command, string.Empty, true);
		}

		/// <summary>
		/// Sends a command with its argument and returns the server's final reply; an error reply
		/// is thrown.
		/// </summary>
		public Invoke Invoke(FtpCommand command, string modifier)
		{
			return Invoke(command, modifier, true);
		}

		/// <summary>
		/// Sends a command with its argument and returns the server's final reply. LIST, NLST
		/// and RETR read their data and drop it; STOR sends none.
		/// </summary>
		/// <param name="command">The command.</param>
		/// <param name="modifier">The argument, or an empty string for none.</param>
		/// <param name="throwException">false to return an error reply instead of throwing it.</param>
		public Invoke Invoke(FtpCommand command, string modifier, bool throwException)
		{
			FtpRequest request = FtpRequest.Create(command, modifier, _encoding);
			try
			{
				if (request.RequireAuthentication)
					Login();
				else if (_control == null)
					Open();

				long count;
				Response response;
				if (!request.UsesDataConnection)
					response = Check(Execute(request));
				else if (command == FtpCommand.Store)
					response = Transfer(request, Stream.Null, null, out count);
				else
					response = Transfer(request, null, delegate { return Stream.Null; }, out count);

				if (command == FtpCommand.Quit)
					Drop();
				return new Invoke(request.ToString(), response);
			}
			catch (ProtocolException ex)
			{
				if (throwException)
					throw;
				return new Invoke(request.ToString(), new Response(ex.Message));
			}
		}

		/// <summary>
		/// Applies the proxy settings of the connection. The control connection supports no
		/// proxy (its <see cref="Proxy.Type"/> is <see cref="ProxyType.None"/>), so there is
		/// nothing to apply.
		/// </summary>
		public void ApplyExtension()
		{
		}

		/// <summary>
		/// Drops the data that has arrived on the control connection and not been read.
		/// </summary>
		public void Clear()
		{
			Clear(0);
		}

		/// <summary>
		/// Drops the data that arrives on the control connection within the given time, for
		/// example late or unasked replies.
		/// </summary>
		/// <param name="milliseconds">How long to wait for such data.</param>
		public void Clear(int milliseconds)
		{
			if (_control == null || _control.Socket == null)
				return;

			DateTime end = DateTime.Now.AddMilliseconds(milliseconds);
			byte[] buffer = new byte[1024];
			while (true)
			{
				int available = _control.Stream.Available;
				if (available > 0)
				{
					_control.Stream.Read(buffer, 0, Math.Min(available, buffer.Length));
					continue;
				}
				int left = (int)(end - DateTime.Now).TotalMilliseconds;
				if (left <= 0 || !_control.Socket.Poll(left * 1000, SelectMode.SelectRead))
					return;
				if (_control.Socket.Available == 0)
				{
					// readable with nothing to read: the server closed the connection
					Drop();
					return;
				}
			}
		}

		/// <summary>
		/// Ends the session with QUIT and closes the control connection.
		/// </summary>
		public void Close()
		{
			if (_control == null)
				return;
			try
			{
				if (_control.Socket != null && _control.Socket.Connected)
					Execute(FtpRequest.Create(FtpCommand.Quit, string.Empty, _encoding));
			}
			catch (Exception)
			{
				// the session ends either way
			}
			Drop();
		}

		/// <summary>
		/// Changes the working directory (CWD).
		/// </summary>
		public void SetDirectory(string remoteDirectory)
		{
			Invoke(FtpCommand.ChangeDirectory, remoteDirectory, true);
		}

		/// <summary>
		/// Lists what a path names. When its last part holds "*" or "?", the directory before it
		/// is listed and the entries whose names match that part are kept; otherwise the server
		/// lists the path itself.
		/// </summary>
		/// <param name="searchPattern">A path, for example "/data/a.txt" or "/data/*.log".</param>
		/// <param name="full">true for a long listing (LIST), false for a name listing (NLST).</param>
		public Listing List(string searchPattern, bool full)
		{
			string pattern = Normalize(searchPattern);
			int slash = pattern.LastIndexOf('/');
			string directory = pattern.Substring(0, slash + 1);
			string name = pattern.Substring(slash + 1);
			if (name.IndexOfAny(new char[] { '*', '?' }) < 0)
				return ReadListing(pattern, directory, full);

			Listing listing = ReadListing(slash == 0 ? "/" : pattern.Substring(0, Math.Max(slash, 0)), directory, full);
			Filter(listing, name);
			return listing;
		}

		/// <summary>
		/// Lists a directory and keeps the entries whose names match a pattern.
		/// </summary>
		/// <param name="searchPattern">"*" and "?" wildcards, matched without regard to case;
		/// empty or "*" keeps all.</param>
		/// <param name="path">The directory; empty for the working directory.</param>
		/// <param name="full">true for a long listing (LIST), false for a name listing (NLST).</param>
		public Listing List(string searchPattern, string path, bool full)
		{
			Listing listing = ReadListing(Normalize(path), path, full);
			Filter(listing, searchPattern);
			return listing;
		}

		/// <summary>
		/// Downloads a remote file to a local file, which is created or overwritten once the
		/// server has accepted the request.
		/// </summary>
		/// <param name="remoteFileName">The remote file.</param>
		/// <param name="localFileName">The local file; empty for the remote file's name.</param>
		public FtpFile Get(string remoteFileName, string localFileName)
		{
			if (string.IsNullOrEmpty(localFileName))
				localFileName = System.IO.Path.GetFileName(Normalize(remoteFileName));

			FileStream file = null;
			try
			{
				long count;
				Transfer(FtpRequest.Create(FtpCommand.Retrieve, remoteFileName, _encoding), null,
					delegate { return file = new FileStream(localFileName, FileMode.Create, FileAccess.Write); }, out count);
				// a server that answers at once without a data phase sent an empty file
				if (file == null)
					file = new FileStream(localFileName, FileMode.Create, FileAccess.Write);
				return new FtpFile(localFileName, remoteFileName, file.Length, count, FtpFileStatus.TransferComplete);
			}
			finally
			{
				if (file != null)
					file.Close();
			}
		}

		/// <summary>
		/// Downloads the files of a remote directory that match a pattern into memory streams.
		/// </summary>
		/// <param name="remoteRoot">The remote directory.</param>
		/// <param name="searchPattern">"*" and "?" wildcards; empty for all files.</param>
		/// <param name="subDirectories">true to take the files of all subdirectories too.</param>
		/// <returns>One <see cref="FtpFile"/> a file, holding a <see cref="MemoryStream"/> at
		/// its start and the remote path.</returns>
		public FtpFile[] Get(string remoteRoot, string searchPattern, bool subDirectories)
		{
			List<FtpFile> results = new List<FtpFile>();
			foreach (ListEntry entry in FindFiles(Normalize(remoteRoot), searchPattern, subDirectories))
			{
				string remoteFileName = Combine(entry.Path, entry.Name);
				MemoryStream memory = new MemoryStream();
				long count;
				Transfer(FtpRequest.Create(FtpCommand.Retrieve, remoteFileName, _encoding), null, delegate { return memory; }, out count);
				memory.Position = 0;
				results.Add(new FtpFile(memory, null, remoteFileName, memory.Length, count, FtpFileStatus.NewFile));
			}
			return results.ToArray();
		}

		/// <summary>
		/// Downloads the files of a remote directory that match a pattern into a local directory.
		/// </summary>
		/// <param name="remoteRoot">The remote directory.</param>
		/// <param name="searchPattern">"*" and "?" wildcards; empty for all files.</param>
		/// <param name="localRoot">The local directory.</param>
		/// <param name="subDirectories">true to take the files of all subdirectories too, each
		/// below localRoot under its remote directory path ("/logs/a.txt" to
		/// localRoot/logs/a.txt); false to put every file straight into localRoot.</param>
		/// <param name="synchronize">true to skip files of which a local copy of the same size
		/// exists.</param>
		public FtpFile[] Get(string remoteRoot, string searchPattern, string localRoot, bool subDirectories, bool synchronize)
		{
			List<FtpFile> results = new List<FtpFile>();
			foreach (ListEntry entry in FindFiles(Normalize(remoteRoot), searchPattern, subDirectories))
			{
				string remoteFileName = Combine(entry.Path, entry.Name);
				string localDirectory = localRoot;
				if (subDirectories)
				{
					string remoteDirectory = remoteFileName.Substring(0, remoteFileName.LastIndexOf('/') + 1).Trim('/');
					localDirectory = System.IO.Path.Combine(localRoot, remoteDirectory.Replace('/', System.IO.Path.DirectorySeparatorChar));
					Directory.CreateDirectory(localDirectory);
				}
				string localFileName = System.IO.Path.Combine(localDirectory, remoteFileName.Substring(remoteFileName.LastIndexOf('/') + 1));

				if (synchronize && File.Exists(localFileName) && new FileInfo(localFileName).Length == entry.Size)
					continue;

				FtpFile file = Get(remoteFileName, localFileName);
				results.Add(new FtpFile(localFileName, remoteFileName, file.Length, file.Count, FtpFileStatus.NewFile));
			}
			return results.ToArray();
		}

		/// <summary>
		/// Downloads a remote file into a stream, from the stream's current position; the stream
		/// is left after the last byte written.
		/// </summary>
		public FtpFile Get(string remoteFileName, Stream localStream)
		{
			long count;
			Transfer(FtpRequest.Create(FtpCommand.Retrieve, remoteFileName, _encoding), null, delegate { return localStream; }, out count);
			return new FtpFile(localStream, null, remoteFileName, count, count, FtpFileStatus.TransferComplete);
		}

		/// <summary>
		/// Uploads a local file.
		/// </summary>
		/// <param name="localFileName">The local file.</param>
		/// <param name="remoteFileName">The remote file; empty for the local file's name in the
		/// working directory.</param>
		public FtpFile Put(string localFileName, string remoteFileName)
		{
			if (string.IsNullOrEmpty(remoteFileName))
				remoteFileName = System.IO.Path.GetFileName(localFileName);

			using (FileStream file = new FileStream(localFileName, FileMode.Open, FileAccess.Read, FileShare.Read))
			{
				long count;
				Transfer(FtpRequest.Create(FtpCommand.Store, remoteFileName, _encoding), file, null, out count);
				return new FtpFile(localFileName, remoteFileName, file.Length, count, FtpFileStatus.TransferComplete);
			}
		}

		/// <summary>
		/// Uploads files given by their local file or stream. A relative remote name is taken
		/// below remoteRoot.
		/// </summary>
		/// <param name="localFiles">The files to upload.</param>
		/// <param name="remoteRoot">The remote directory.</param>
		/// <param name="subDirectories">true to make the remote directories of each file first.</param>
		public FtpFile[] Put(FtpFile[] localFiles, string remoteRoot, bool subDirectories)
		{
			List<FtpFile> results = new List<FtpFile>();
			foreach (FtpFile file in localFiles)
			{
				string remoteFileName = Normalize(file.RemoteFileName);
				if (!remoteFileName.StartsWith("/", StringComparison.Ordinal))
					remoteFileName = Combine(Normalize(remoteRoot), remoteFileName);
				if (subDirectories)
					MakeDirectories(remoteFileName.Substring(0, remoteFileName.LastIndexOf('/') + 1));

				FtpFile sent = string.IsNullOrEmpty(file.LocalFileName) ? Put(file.LocalStream, remoteFileName) : Put(file.LocalFileName, remoteFileName);
				results.Add(new FtpFile(file.LocalStream, file.LocalFileName, remoteFileName, sent.Length, sent.Count, FtpFileStatus.NewFile));
			}
			return results.ToArray();
		}

		/// <summary>
		/// Uploads the files of a local directory that match a pattern into a remote directory.
		/// </summary>
		/// <param name="localRoot">The local directory.</param>
		/// <param name="searchPattern">A file pattern of <see cref="Directory.GetFiles(string, string)"/>; empty for all files.</param>
		/// <param name="remoteRoot">The remote directory.</param>
		/// <param name="subDirectories">true to upload the files of all subdirectories too, each
		/// under the same relative path, making the remote directories that lack.</param>
		/// <param name="synchronize">true to skip files of which a remote copy of the same size
		/// exists.</param>
		public FtpFile[] Put(string localRoot, string searchPattern, string remoteRoot, bool subDirectories, bool synchronize)
		{
			List<FtpFile> results = new List<FtpFile>();
			PutDirectory(localRoot, string.IsNullOrEmpty(searchPattern) ? "*" : searchPattern, Normalize(remoteRoot), subDirectories, synchronize, results);
			return results.ToArray();
		}

		/// <summary>
		/// Uploads a stream; a seekable stream is sent from its start.
		/// </summary>
		public FtpFile Put(Stream localStream, string remoteFileName)
		{
			if (localStream.CanSeek)
				localStream.Seek(0, SeekOrigin.Begin);

			long count;
			Transfer(FtpRequest.Create(FtpCommand.Store, remoteFileName, _encoding), localStream, null, out count);
			return new FtpFile(localStream, null, remoteFileName, count, count, FtpFileStatus.TransferComplete);
		}

		/// <summary>
		/// Deletes the files of the working directory that match a pattern.
		/// </summary>
		public FtpFile[] Delete(string searchPattern, bool subDirectories, bool removeEmptyDirectories)
		{
			return Delete(string.Empty, searchPattern, subDirectories, removeEmptyDirectories);
		}

		/// <summary>
		/// Deletes one remote file (DELE).
		/// </summary>
		/// <param name="remoteRoot">The remote directory; empty for the working directory.</param>
		/// <param name="remoteFileName">The file name.</param>
		public FtpFile Delete(string remoteRoot, string remoteFileName)
		{
			Invoke(FtpCommand.DeleteFile, Combine(Normalize(remoteRoot), remoteFileName), true);
			return new FtpFile(remoteFileName, FtpFileStatus.DeleteComplete);
		}

		/// <summary>
		/// Deletes the files of a remote directory that match a pattern. The directory itself
		/// stays.
		/// </summary>
		/// <param name="remoteRoot">The remote directory; empty for the working directory.</param>
		/// <param name="searchPattern">"*" and "?" wildcards; empty for all files.</param>
		/// <param name="subDirectories">true to delete in all subdirectories too.</param>
		/// <param name="removeEmptyDirectories">true to remove (RMD) each subdirectory left
		/// empty; one left with entries is reported as
		/// <see cref="FtpFileStatus.DeleteCompleteNotEmpty"/>.</param>
		/// <returns>The deleted files and directories with their remote paths.</returns>
		public FtpFile[] Delete(string remoteRoot, string searchPattern, bool subDirectories, bool removeEmptyDirectories)
		{
			List<FtpFile> results = new List<FtpFile>();
			DeleteDirectory(Normalize(remoteRoot), searchPattern, subDirectories, removeEmptyDirectories, results);
			return results.ToArray();
		}

		#region Session

		private void Open()
		{
			Drop();

			string host = _server;
			int port = DefaultPort;
			int colon = _server.LastIndexOf(':');
			if (colon > 0 && int.TryParse(_server.Substring(colon + 1), NumberStyles.None, CultureInfo.InvariantCulture, out port))
				host = _server.Substring(0, colon);
			else
				port = DefaultPort;

			Tcp control = CreateConnection();
			_control = control;
			try
			{
				control.Connect(host, port);
				Response greeting = ReadResponse();
				// 120: the server is not ready yet and sends 220 when it is
				while (greeting.Code == 120)
					greeting = ReadResponse();
				Check(greeting);
			}
			catch (Exception)
			{
				Drop();
				throw;
			}
		}

		private void Login()
		{
			if (Connected)
				return;

			Open();
			try
			{
				Response response = Execute(FtpRequest.Create(FtpCommand.User, _username, _encoding));
				if (response.Code == 331)
					response = Execute(FtpRequest.Create(FtpCommand.Password, _password, _encoding));
				Check(response);
				if (response.Code != 230 && response.Code != 202)
					throw new ProtocolException(response.ToString());
				_loggedIn = true;
			}
			catch (Exception)
			{
				Drop();
				throw;
			}
		}

		private void Drop()
		{
			if (_control != null)
				_control.Close();
			_control = null;
			_loggedIn = false;
			_sentType = null;
		}

		private Tcp CreateConnection()
		{
			Tcp tcp = new Tcp();
			tcp.Encoding = _encoding;
			tcp.ConnectTimeout = _timeout;
			tcp.ReceiveTimeout = _timeout;
			tcp.SendTimeout = _timeout;
			return tcp;
		}

		private Response Execute(FtpRequest request)
		{
			byte[] line = request.GetBytes();
			_control.Stream.Write(line, 0, line.Length);
			return ReadResponse();
		}

		/// <summary>
		/// Reads one reply; of a multi-line reply ("123-" ... "123 ") the last line is kept.
		/// </summary>
		private Response ReadResponse()
		{
			string line = ReadLine();
			if (line.Length > 3 && line[3] == '-')
			{
				string last = line.Substring(0, 3) + " ";
				do
				{
					line = ReadLine();
				}
				while (!line.StartsWith(last, StringComparison.Ordinal));
			}
			return new Response(line);
		}

		private string ReadLine()
		{
			string line = _control.Stream.Read("\n");
			if (line.Length == 0)
			{
				Drop();
				throw new ProtocolException("421 The server closed the connection.");
			}
			return line.TrimEnd('\r', '\n');
		}

		/// <summary>
		/// Throws a reply of 400 or more, or one without a reply code.
		/// </summary>
		private static Response Check(Response response)
		{
			if (response.Code < 100 || response.Code >= 400)
				throw new ProtocolException(response.ToString());
			return response;
		}

		#endregion Session

		#region Data

		/// <summary>
		/// Runs a command over a passive data connection: sends from source, or writes to the
		/// stream that target opens once the server has accepted the command.
		/// </summary>
		private Response Transfer(FtpRequest request, Stream source, Func<Stream> target, out long count)
		{
			count = 0;
			Login();

			string type = _fileType == FileType.Image ? "I" : "A";
			if (type != _sentType)
			{
				Check(Execute(FtpRequest.Create(FtpCommand.Type, type, _encoding)));
				_sentType = type;
			}

			Response passive = Check(Execute(FtpRequest.Create(FtpCommand.Passive, string.Empty, _encoding)));
			Match address = Regex.Match(passive.Text, @"(\d+),(\d+),(\d+),(\d+),(\d+),(\d+)");
			if (!address.Success)
				throw new ProtocolException(passive.ToString());
			string host = string.Join(".", new string[] { address.Groups[1].Value, address.Groups[2].Value, address.Groups[3].Value, address.Groups[4].Value });
			if (host == "0.0.0.0")
				host = _control.RemoteEndPoint.Address.ToString();
			int port = int.Parse(address.Groups[5].Value, CultureInfo.InvariantCulture) * 256 + int.Parse(address.Groups[6].Value, CultureInfo.InvariantCulture);

			Tcp data = CreateConnection();
			try
			{
				data.Connect(host, port);
				Response response = Check(Execute(request));
				if (response.Code >= 200)
					return response;

				byte[] buffer = new byte[8192];
				int read;
				if (source != null)
				{
					while ((read = source.Read(buffer, 0, buffer.Length)) > 0)
					{
						data.Stream.Write(buffer, 0, read);
						count += read;
					}
					data.Socket.Shutdown(SocketShutdown.Send);
				}
				else
				{
					Stream output = target();
					while ((read = data.Stream.Read(buffer, 0, buffer.Length)) > 0)
					{
						output.Write(buffer, 0, read);
						count += read;
					}
				}
			}
			finally
			{
				data.Close();
			}
			return Check(ReadResponse());
		}

		private Listing ReadListing(string path, string listedPath, bool full)
		{
			MemoryStream text = new MemoryStream();
			long count;
			Transfer(FtpRequest.Create(full ? FtpCommand.List : FtpCommand.NameList, path, _encoding), null, delegate { return text; }, out count);
			return new Listing(_encoding.GetString(text.ToArray()), listedPath, full);
		}

		/// <summary>
		/// Finds the remote files below a directory whose names match a pattern; each entry keeps
		/// the directory it was listed in as its <see cref="ListEntry.Path"/>, and its size.
		/// </summary>
		private List<ListEntry> FindFiles(string remoteRoot, string searchPattern, bool subDirectories)
		{
			List<ListEntry> files = new List<ListEntry>();
			foreach (ListEntry entry in ReadListing(remoteRoot, remoteRoot, true))
			{
				if (entry.Type == EntryType.File && IsMatch(entry.Name, searchPattern))
					files.Add(entry);
				else if (entry.Type == EntryType.Directory && subDirectories)
					files.AddRange(FindFiles(Combine(remoteRoot, entry.Name), searchPattern, true));
			}
			return files;
		}

		private void PutDirectory(string localDirectory, string searchPattern, string remoteDirectory, bool subDirectories, bool synchronize, List<FtpFile> results)
		{
			Listing remote = synchronize ? ReadListing(remoteDirectory, remoteDirectory, true) : null;
			foreach (string localFileName in Directory.GetFiles(localDirectory, searchPattern))
			{
				string name = System.IO.Path.GetFileName(localFileName);
				if (remote != null && HasFile(remote, name, new FileInfo(localFileName).Length))
					continue;

				FtpFile sent = Put(localFileName, Combine(remoteDirectory, name));
				results.Add(new FtpFile(localFileName, sent.RemoteFileName, sent.Length, sent.Count, FtpFileStatus.NewFile));
			}

			if (!subDirectories)
				return;
			foreach (string localChild in Directory.GetDirectories(localDirectory))
			{
				string remoteChild = Combine(remoteDirectory, System.IO.Path.GetFileName(localChild));
				Invoke(FtpCommand.MakeDirectory, remoteChild, false);
				PutDirectory(localChild, searchPattern, remoteChild, true, synchronize, results);
			}
		}

		private static bool HasFile(Listing listing, string name, long size)
		{
			foreach (ListEntry entry in listing)
			{
				if (entry.Type == EntryType.File && entry.Name == name && entry.Size == size)
					return true;
			}
			return false;
		}

		/// <summary>
		/// Deletes the matching files of a directory and, when asked, of its subdirectories;
		/// returns whether the directory is left without entries.
		/// </summary>
		private bool DeleteDirectory(string remoteDirectory, string searchPattern, bool subDirectories, bool removeEmptyDirectories, List<FtpFile> results)
		{
			bool empty = true;
			foreach (ListEntry entry in ReadListing(remoteDirectory, remoteDirectory, true))
			{
				string name = Combine(remoteDirectory, entry.Name);
				switch (entry.Type)
				{
					case EntryType.Dot:
						break;
					case EntryType.Directory:
						if (!subDirectories || !DeleteDirectory(name, searchPattern, true, removeEmptyDirectories, results))
						{
							if (subDirectories && removeEmptyDirectories)
								results.Add(new FtpFile(name, FtpFileStatus.DeleteCompleteNotEmpty));
							empty = false;
						}
						else if (removeEmptyDirectories)
						{
							Invoke(FtpCommand.RemoveDirectory, name, true);
							results.Add(new FtpFile(name, FtpFileStatus.DeleteComplete));
						}
						else
						{
							empty = false;
						}
						break;
					default:
						if (IsMatch(entry.Name, searchPattern))
						{
							Invoke(FtpCommand.DeleteFile, name, true);
							results.Add(new FtpFile(name, FtpFileStatus.DeleteComplete));
						}
						else
						{
							empty = false;
						}
						break;
				}
			}
			return empty;
		}

		private void MakeDirectories(string remoteDirectory)
		{
			string path = remoteDirectory.StartsWith("/", StringComparison.Ordinal) ? "/" : string.Empty;
			foreach (string part in remoteDirectory.Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
			{
				path += part + "/";
				Invoke(FtpCommand.MakeDirectory, path.TrimEnd('/'), false);
			}
		}

		#endregion Data

		#region Names

		private static void Filter(Listing listing, string searchPattern)
		{
			for (int i = listing.Count - 1; i >= 0; i--)
			{
				string name = listing[i].Name;
				if (!IsMatch(name.Substring(name.LastIndexOf('/') + 1), searchPattern))
					listing.RemoveAt(i);
			}
		}

		/// <summary>
		/// Matches a name against "*" and "?" wildcards without regard to case; an empty pattern,
		/// "*", "**" and "*.*" match every name.
		/// </summary>
		private static bool IsMatch(string name, string searchPattern)
		{
			if (string.IsNullOrEmpty(searchPattern) || searchPattern == "*" || searchPattern == "**" || searchPattern == "*.*")
				return true;
			string regex = "^" + Regex.Escape(searchPattern).Replace(@"\*", ".*").Replace(@"\?", ".") + "$";
			return Regex.IsMatch(name, regex, RegexOptions.IgnoreCase);
		}

		private static string Normalize(string path)
		{
			return (path ?? string.Empty).Replace('\\', '/');
		}

		private static string Combine(string directory, string name)
		{
			if (directory.Length == 0)
				return name;
			return directory.EndsWith("/", StringComparison.Ordinal) ? directory + name : directory + "/" + name;
		}

		#endregion Names
	}
}
