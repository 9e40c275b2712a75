using System;
using System.Text.RegularExpressions;

namespace VALRIVIA.Framework.Net.Mail
{
	/// <summary>
	/// Orders and compares addresses by domain, then by user. Friendly names and server responses
	/// play no part in comparison.
	/// </summary>
	public class MailAddress : IComparable
	{
		private Response _serverResponse;
		public string Address
		{
			get
			{
				return (string.Format("<{0}@{1}>", User, Domain));
			}
		}

		private string _domain = "";
		public string Domain
		{
			get 
			{
				return _domain;
			}
			set
			{
				_domain = value;
			}
		}

		private string _friendly = "";
		public string Friendly
		{
			get 
			{
				return _friendly;
			}
			set
			{
				_friendly = value;
			}
		}

		public Response ServerResponse
		{
			get 
			{
				return _serverResponse;
			}
			set
			{
				_serverResponse = value;
			}
		}

		private string _user = "";
		public string User
		{
			get 
			{
				return _user;
			}
			set
			{
				_user = value;
			}
		}

		public MailAddress(string eMailAddress)
		{
			// The optional friendly name is either a quoted run or a single whitespace character,
			// and the address may sit in angle brackets. Input without '@' does not match, and all
			// three parts stay empty strings.
			Regex r = new Regex(@"(?:""(?<friendly>[^""]*)""|(?<friendly>\s))?\s*<?" + 
				@"(?<user>[^<]*)\@(?<domain>[^>]*)");
			Match m = r.Match(eMailAddress);

			_friendly = m.Groups["friendly"].Value;
			_user = m.Groups["user"].Value;
			_domain = m.Groups["domain"].Value;
		}

		public MailAddress(string friendlyName, string user, string domain)
		{
			_friendly = friendlyName;
			_user = user;
			_domain = domain;
		}

		public int CompareTo(object obj)
		{
			// A non-MailAddress argument throws InvalidCastException. Null throws
			// NullReferenceException.
			MailAddress address = (MailAddress)obj;

			// The argument is compared against this instance, so the sort order runs opposite to
			// the usual CompareTo convention.
			int returnValue = string.Compare(address.Domain, Domain);
			if( returnValue == 0 ) 
				returnValue = string.Compare(address.User, User);

			return returnValue;
		}

		public override string ToString()
		{
			// Prints User, not Friendly, inside the quotes.
			return (string.Format("\"{0}\" {1}", User, Address));
		}
	}
}
