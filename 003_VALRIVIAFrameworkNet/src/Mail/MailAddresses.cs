/*
 * ArrayList of MailAddress built by splitting a delimited string, where the MailAddress string
 * constructor parses each piece. Untyped Add throws, so items enter only through the typed
 * overloads. Remove matches by domain and then user through CompareTo.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;

namespace VALRIVIA.Framework.Net.Mail
{
	public class MailAddresses : ArrayList
	{
		public new MailAddress this[int index]
		{
			get { return (MailAddress)base[index]; }
			set { base[index] = value; }
		}

		/// <summary>
		/// The default constructor starts with an empty list.
		/// </summary>
		public MailAddresses()
		{
		}

		public MailAddresses(string sourceString) : this(sourceString, ",")
		{
		}

		public MailAddresses(string sourceString, string delimiter)
		{
			Add(sourceString, delimiter);
		}

		/// <summary>
		/// Calls through IList.Add or an object-typed Add land here and throw, which keeps
		/// non-address items out of the list.
		/// </summary>
		public override int Add(object mustBeAddress)
		{
			throw new NotSupportedException();
		}

		public int Add(MailAddress address)
		{
			return base.Add(address);
		}
		
		public void Add(string sourceString)
		{
			Add(sourceString, ",");
		}

		public void Add(string sourceString, string delimiter)
		{
			// Splits on each character of the delimiter. Empty pieces, as in "a@x,,b@y" or with a
			// trailing comma, still become entries whose parts are empty strings.
			foreach(string s in sourceString.Split(delimiter.ToCharArray()))
				Add(new MailAddress(s));
		}

		public void Add(MailAddresses inputList)
		{
			foreach(MailAddress address in inputList)
				Add(address);
		}

		/// <summary>
		/// The comparison is culture-sensitive and case-sensitive on domain and then user. Returns
		/// the last address removed, or null if none matched.
		/// </summary>
		public MailAddress Remove(string mailAddressString)
		{
			MailAddress removedAddress = null;

			for(int i = 0; i <= base.Count - 1; i++)
			{
				MailAddress m = new MailAddress(mailAddressString);

				if(this[i].CompareTo(m) == 0)
				{
					removedAddress = this[i];
					base.Remove(removedAddress);
				}
			}

			return removedAddress;
		}
		
		public void RemoveDuplicates()
		{
		}

		public MailAddresses[] SplitByDomain()
		{
			List<MailAddresses> splitList = new List<MailAddresses>();

			return splitList.ToArray();
		}

		public override string ToString()
		{
			StringBuilder returnValue = new StringBuilder();

			return returnValue.ToString();
		}

		public void Verify(string servers, int timeout)
		{
		}
	}
}
