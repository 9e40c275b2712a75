// Stand-in for the ComponentOne zip library (C1.C1Zip), which no registry serves: it hands on to DotNetZip (Ionic.Zip).
using System;
using System.IO;

namespace C1.C1Zip
{
	/// <summary>
	/// The entries of a <see cref="C1ZipFile"/>. Names may use "\" or "/" between their parts; an entry added under a
	/// name that exists replaces it.
	/// </summary>
	public class C1ZipEntryCollection
	{
		private readonly C1ZipFile _owner;

		internal C1ZipEntryCollection(C1ZipFile owner)
		{
			_owner = owner;
		}

		/// <summary>
		/// Adds a file's content, or a directory entry when <paramref name="path"/> is a directory, under
		/// <paramref name="entryName"/>.
		/// </summary>
		public void Add(string path, string entryName)
		{
			if (Directory.Exists(path))
			{
				_owner.Add(entryName, null, Directory.GetLastWriteTime(path));
			}
			else
			{
				_owner.Add(entryName, File.ReadAllBytes(path), File.GetLastWriteTime(path));
			}
		}

		/// <summary>
		/// Adds the rest of <paramref name="stream"/>, from its position to its end, under <paramref name="entryName"/>.
		/// </summary>
		public void Add(Stream stream, string entryName)
		{
			using (MemoryStream memory = new MemoryStream())
			{
				stream.CopyTo(memory);
				_owner.Add(entryName, memory.ToArray(), DateTime.Now);
			}
		}

		/// <summary>
		/// Adds everything inside a folder, its subfolders as directory entries, named relative to the folder.
		/// </summary>
		public void AddFolder(string path)
		{
			DirectoryInfo root = new DirectoryInfo(path);
			int prefix = root.FullName.TrimEnd(Path.DirectorySeparatorChar).Length + 1;
			foreach (DirectoryInfo directory in root.GetDirectories("*", SearchOption.AllDirectories))
			{
				_owner.Add(directory.FullName.Substring(prefix), null, directory.LastWriteTime);
			}
			foreach (FileInfo file in root.GetFiles("*", SearchOption.AllDirectories))
			{
				_owner.Add(file.FullName.Substring(prefix), File.ReadAllBytes(file.FullName), file.LastWriteTime);
			}
		}

		/// <summary>
		/// Whether an entry of that name exists; a directory matches with or without the final separator.
		/// </summary>
		public bool Contains(string name)
		{
			return _owner.Contains(name);
		}

		/// <summary>
		/// Writes the entry's content to the file <paramref name="destination"/>, decrypting it with the zip file's
		/// password.
		/// </summary>
		public void Extract(string entryName, string destination)
		{
			_owner.Extract(entryName, destination);
		}
	}
}
