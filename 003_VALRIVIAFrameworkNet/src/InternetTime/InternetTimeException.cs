/*
 * The exception the time clients throw, usually wrapping the failure that caused it; its
 * constructors are internal to the assembly.
 */
using System;

namespace VALRIVIA.Framework.Net.InternetTime
{
	/// <summary>インターネットタイムの例外クラス
	/// </summary>
	public class InternetTimeException : ApplicationException
	{
		internal InternetTimeException(string message) : 
		base(message)
		{
		}

		internal InternetTimeException(string message, 
			System.Exception innerException) : 
		base(message, innerException)
		{
		}
		
	}
}
