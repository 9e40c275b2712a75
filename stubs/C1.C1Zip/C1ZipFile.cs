// Stand-in for the ComponentOne zip library (C1.C1Zip), which no registry serves: it hands on to DotNetZip (Ionic.Zip).
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Ionic.Zip;

namespace C1.C1Zip
{
	/// <summary>
	/// A zip file on disk. Entries added outside a batch are written at once; inside a batch (OpenBatch ... CloseBatch)
	/// they are written together when the batch closes. Entries are encrypted with <see cref="Password"/> unless it is
	/// empty.
	/// </summary>
	public class C1ZipFile
	{
		private readonly string _fileName;
		private readonly Dictionary<string, PendingEntry> _pending = new Dictionary<string, PendingEntry>(StringComparer.OrdinalIgnoreCase);
		private ZipFile _zip;
		private bool _batch;

		/// <summary>
		/// Opens the zip file, or prepares a new one that is written when the first entry is added.
		/// </summary>
		public C1ZipFile(string fileName)
		{
			_fileName = Path.GetFullPath(fileName);
			_zip = File.Exists(_fileName) ? Read(_fileName) : new ZipFile();
			Entries = new C1ZipEntryCollection(this);
		}

		/// <summary>
		/// The password that encrypts the entries added and decrypts the entries extracted; empty for none.
		/// </summary>
		public string Password { get; set; }

		/// <summary>
		/// The entries of the zip file.
		/// </summary>
		public C1ZipEntryCollection Entries { get; }

		/// <summary>
		/// Starts a batch: added entries are kept until <see cref="CloseBatch"/>.
		/// </summary>
		public void OpenBatch()
		{
			_batch = true;
		}

		/// <summary>
		/// Ends the batch and writes the entries added in it.
		/// </summary>
		public void CloseBatch()
		{
			_batch = false;
			Commit();
		}

		/// <summary>
		/// Adds or replaces an entry; <paramref name="data"/> is <c>null</c> for a directory.
		/// </summary>
		internal void Add(string name, byte[] data, DateTime lastModified)
		{
			name = Normalize(name);
			if (data == null && !name.EndsWith("/"))
			{
				name += "/";
			}
			_pending[name] = new PendingEntry { Data = data, LastModified = lastModified };
			if (!_batch)
			{
				Commit();
			}
		}

		/// <summary>
		/// Whether a file or directory entry of that name exists; a directory matches with or without the final slash.
		/// </summary>
		internal bool Contains(string name)
		{
			name = Normalize(name);
			return _pending.ContainsKey(name) || _pending.ContainsKey(name + "/") || _zip.ContainsEntry(name) || _zip.ContainsEntry(name + "/");
		}

		/// <summary>
		/// Writes an entry's content to a file, or creates the directory for a directory entry.
		/// </summary>
		internal void Extract(string name, string destination)
		{
			name = Normalize(name);
			PendingEntry pending;
			if (_pending.TryGetValue(name, out pending) || _pending.TryGetValue(name + "/", out pending))
			{
				if (pending.Data == null)
				{
					Directory.CreateDirectory(destination);
				}
				else
				{
					File.WriteAllBytes(destination, pending.Data);
				}
				return;
			}

			ZipEntry entry = _zip[name] ?? _zip[name + "/"];
			if (entry == null)
			{
				throw new ArgumentException(string.Format("The zip file {0} holds no entry {1}.", _fileName, name), "name");
			}
			if (entry.IsDirectory)
			{
				Directory.CreateDirectory(destination);
				return;
			}
			using (FileStream stream = new FileStream(destination, FileMode.Create, FileAccess.Write))
			{
				if (entry.UsesEncryption)
				{
					entry.ExtractWithPassword(stream, Password);
				}
				else
				{
					entry.Extract(stream);
				}
			}
		}

		/// <summary>
		/// Zip entry names use "/" between their parts.
		/// </summary>
		private static string Normalize(string name)
		{
			return name.Replace('\\', '/');
		}

		/// <summary>
		/// Writes the pending entries into the zip file and reopens it.
		/// </summary>
		private void Commit()
		{
			if (_pending.Count == 0)
			{
				return;
			}
			_zip.Password = string.IsNullOrEmpty(Password) ? null : Password;
			_zip.AlternateEncoding = Encoding.UTF8;
			_zip.AlternateEncodingUsage = ZipOption.AsNecessary;
			foreach (KeyValuePair<string, PendingEntry> pair in _pending)
			{
				if (_zip.ContainsEntry(pair.Key))
				{
					_zip.RemoveEntry(pair.Key);
				}
				ZipEntry entry = pair.Value.Data == null ? _zip.AddDirectoryByName(pair.Key) : _zip.UpdateEntry(pair.Key, pair.Value.Data);
				entry.LastModified = pair.Value.LastModified;
			}
			_zip.Save(_fileName);
			_zip.Dispose();
			_pending.Clear();
			_zip = Read(_fileName);
		}

		/// <summary>
		/// Reads the zip file through memory, so that no handle on it stays open.
		/// </summary>
		private static ZipFile Read(string fileName)
		{
			return ZipFile.Read(new MemoryStream(File.ReadAllBytes(fileName)));
		}

		private class PendingEntry
		{
			public byte[] Data;
			public DateTime LastModified;
		}
	}
}
