namespace VALRIVIA.Framework.Net.Ftp
{
	using System;
	using System.Globalization;
	using System.Text.RegularExpressions;

	/// <summary>
	/// One line of a directory listing.
	/// </summary>
	public class ListEntry
	{
		// Unix "ls -l": type and permissions, links, owner, group, size, "MMM d HH:mm" or
		// "MMM d yyyy", name. Links and group are optional, as some devices leave them out.
		private static readonly Regex UnixLine = new Regex(
			@"^(?<type>[-dlbcpsD])\S{9}\S*\s+(?:\d+\s+)?(?:\S+\s+){1,2}(?<size>\d+)\s+(?<time>[A-Za-z]{3}\s+\d{1,2}\s+(?:\d{1,2}:\d{2}|\d{4}))\s+(?<name>.+)$",
			RegexOptions.Compiled);

		// DOS "dir": "MM-dd-yy  hh:mmtt", "<DIR>" or the size, name.
		private static readonly Regex DosLine = new Regex(
			@"^(?<date>\d{1,2}-\d{1,2}-\d{2,4})\s+(?<time>\d{1,2}:\d{2}\s*(?:[AaPp][Mm])?)\s+(?:(?<dir><DIR>)|(?<size>\d+))\s+(?<name>.+)$",
			RegexOptions.Compiled | RegexOptions.IgnoreCase);

		private string _line;
		private string _name;
		private string _path;
		private EntryType _type;
		private long _size;
		private string _timeStamp = string.Empty;

		/// <summary>
		/// Gets the name as the server wrote it: a bare name in a long listing, the name or path a
		/// name listing gave.
		/// </summary>
		public string Name
		{
			get { return _name; }
		}

		/// <summary>
		/// Gets the path that was listed.
		/// </summary>
		public string Path
		{
			get { return _path; }
		}

		/// <summary>
		/// Gets the kind of the entry.
		/// </summary>
		public EntryType Type
		{
			get { return _type; }
		}

		/// <summary>
		/// Gets the size in bytes; 0 for directories and name listings.
		/// </summary>
		public long Size
		{
			get { return _size; }
		}

		/// <summary>
		/// Gets the time stamp as listed, with single spaces: "Nov 1 18:27" or "Dec 2 2013" in a
		/// Unix listing, "03-05-19 02:20PM" in a DOS listing, empty otherwise.
		/// </summary>
		public string TimeStamp
		{
			get { return _timeStamp; }
		}

		/// <summary>
		/// Parses one listing line.
		/// </summary>
		/// <param name="line">The line without its line end.</param>
		/// <param name="path">The path that was listed.</param>
		/// <param name="full">true for a LIST line, false for an NLST line.</param>
		internal ListEntry(string line, string path, bool full)
		{
			_line = line;
			_path = path;
			_name = line.Trim();
			_type = EntryType.Unknown;

			Match match;
			if (full && (match = UnixLine.Match(line)).Success)
			{
				_name = match.Groups["name"].Value;
				_size = long.Parse(match.Groups["size"].Value, CultureInfo.InvariantCulture);
				_timeStamp = Regex.Replace(match.Groups["time"].Value, @"\s+", " ");
				switch (match.Groups["type"].Value)
				{
					case "-":
						_type = EntryType.File;
						break;
					case "d":
					case "D":
						_type = EntryType.Directory;
						break;
					case "l":
						// a link is listed as "name -> target"
						int arrow = _name.IndexOf(" -> ", StringComparison.Ordinal);
						if (arrow > 0)
							_name = _name.Substring(0, arrow);
						break;
				}
			}
			else if (full && (match = DosLine.Match(line)).Success)
			{
				_name = match.Groups["name"].Value;
				_timeStamp = match.Groups["date"].Value + " " + Regex.Replace(match.Groups["time"].Value, @"\s+", string.Empty);
				if (match.Groups["dir"].Success)
				{
					_type = EntryType.Directory;
				}
				else
				{
					_type = EntryType.File;
					_size = long.Parse(match.Groups["size"].Value, CultureInfo.InvariantCulture);
				}
			}

			if (_name == "." || _name == "..")
				_type = EntryType.Dot;
		}

		/// <summary>
		/// Returns the listing line as the server sent it.
		/// </summary>
		public override string ToString()
		{
			return _line;
		}
	}
}
