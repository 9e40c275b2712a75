namespace VALRIVIA.Framework.Net.Ftp
{
	using System;
	using System.Collections;

	/// <summary>
	/// The entries of a directory listing, in the order the server sent them.
	/// </summary>
	public class Listing : ArrayList
	{
		/// <summary>
		/// Gets the entry at the index.
		/// </summary>
		public new ListEntry this[int index]
		{
			get { return (ListEntry)base[index]; }
		}

		/// <summary>
		/// Parses the text of a listing into entries, one a line; empty lines and the "total"
		/// line of a Unix long listing are left out.
		/// </summary>
		/// <param name="text">The listing as the server sent it.</param>
		/// <param name="path">The path that was listed.</param>
		/// <param name="full">true for a long (LIST) listing, false for a name (NLST) listing.</param>
		internal Listing(string text, string path, bool full)
		{
			foreach (string raw in text.Split('\n'))
			{
				string line = raw.TrimEnd('\r');
				if (line.Trim().Length == 0)
					continue;
				if (full && line.StartsWith("total ", StringComparison.OrdinalIgnoreCase))
					continue;
				base.Add(new ListEntry(line, path, full));
			}
		}
	}
}
