/*
 * ArrayList of header lines kept as strings. Lines are found by label prefix, and HeaderLabelType
 * lines are added as "label value", with the label text from the type's ValueAttribute. ToString
 * joins the lines as they are, and GetBytes encodes that text with Encoding.Default, which depends
 * on the machine.
 */
using System;
using System.Collections;
using System.IO;
using System.Text;
using VALRIVIA.Framework.Attribute;

namespace VALRIVIA.Framework.Net.Mail
{
	public class MailHeader : ArrayList
	{
		private bool _allowUtf8Encoding = true;
		public bool AllowUtf8Encoding
		{
			get 
			{
				return _allowUtf8Encoding;
			}
			set
			{
				_allowUtf8Encoding = value;
			}
		}

		private bool _encodingError = false;
		public bool EncodingError { get { return _encodingError; } }

		public new string this[int index]
		{
			get { return Convert.ToString(base[index]); }
			set { base[index] = value; }
		}

		/// <summary>
		/// Resolves the label text through ValueAttribute and then searches by prefix like the
		/// string indexer.
		/// </summary>
		public string this[HeaderLabelType type]
		{
			get { return this[Convert.ToString(ValueAttribute.GetValueAttribute(type))]; }
		}

		/// <summary>
		/// Returns the first line that starts with the label (culture-sensitive), or null. Because
		/// it is a prefix match, a short label also matches longer labels that begin with it.
		/// </summary>
		public string this[string label]
		{
			get
			{
				for(int i = 0; i <= base.Count - 1; i++)
				{	
					string s = Convert.ToString(base[i]);
							
					if(s.StartsWith(label))
						return s;
				}

				return null;
			}
		}

		private int _maxLineLength = 997;
		public int MaxLineLength
		{
			get 
			{
				return _maxLineLength;
			}
			set
			{
				_maxLineLength = value;
			}
		}

		private string _subject = "";
		public string Subject
		{
			get 
			{
				return _subject;
			}
			set
			{
				_subject = value;
			}
		}

		private bool _utf8Encoded = false;
		public bool Utf8Encoded { get { return _utf8Encoded; } }

		public MailHeader() : this("")
		{
		}

		public MailHeader(string header)
		{
		}

		public MailHeader(Stream header)
		{
		}

		public int Add(string label)
		{
			return base.Add(label);
		}

		/// <summary>
		/// Joins the label text and the value with exactly one space.
		/// </summary>
		public void Add(HeaderLabelType type, string value)
		{
			Add(string.Format("{0} {1}", ValueAttribute.GetValueAttribute(type), value));
		}

		/// <summary>
		/// Overwrites entries in array starting at index; ArrayList.SetRange throws
		/// ArgumentOutOfRangeException if index + Count exceeds array.Count.
		/// </summary>
		public void CopyTo(MailHeader array, int index)
		{
			array.SetRange(index, this);
		}

		public byte[] GetBytes()
		{
			return Encoding.Default.GetBytes(ToString());
		}

		public string Remove(HeaderLabelType type)
		{
			string label = Convert.ToString(ValueAttribute.GetValueAttribute(type));
			string removedLabel = null;

			// Walks backwards so RemoveAt does not shift lines that are still to be checked. Every
			// line with the prefix is removed, and the one returned is the earliest in the list.
			for(int i = base.Count - 1; i >= 0; i--)
			{
				if(this[i].StartsWith(label))
				{
					removedLabel = this[i];
					base.RemoveAt(i);
				}
			}

			return removedLabel;
		}

		public string Remove(string label)
		{
			string removedLabel = null;

			// Matches whole lines with a culture-sensitive comparison; returns the matched line or
			// null.
			for(int i = 0; i <= base.Count - 1; i++)
			{
				if(this[i].CompareTo(label) == 0)
				{
					removedLabel = this[i];
					base.Remove(removedLabel);
				}
			}

			return removedLabel;
		}

		/// <summary>
		/// Lines are appended with no separator, so each entry must carry its own line ending.
		/// </summary>
		public override string ToString()
		{
			StringBuilder returnValue = new StringBuilder();

			for(int i = 0; i <= base.Count - 1; i++)
				returnValue.Append(this[i]);

			return returnValue.ToString();
		}
	}
}
