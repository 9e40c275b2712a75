namespace VALRIVIA.Framework.Net
{
	using System;

	/// <summary>
	/// A class that represents the server response.
	/// </summary>
	#if NET
	[CLSCompliant(false)]
	#endif
	public class Response
	{
		private int _code;
		
		/// <summary>
		/// Gets the code returned from the server.
		/// </summary>
		public int Code
		{
			get { return _code; }
		}

		/// <summary>
		/// Gets the text returned from the server.
		/// </summary>
		public string Text
		{
			get { return _text; }
		}

		private string _text = string.Empty;
		private string _response = string.Empty;

		/// <summary>
		/// Constructs a new instance of this class.
		/// </summary>
		/// <param name="response">Response string to parse.</param>
		public Response(string response)
		{
			_response = response;

			if (response.Length > 4 && int.TryParse(response.Substring(0, 3), out _code))
				_text = response.Substring(4).Replace("\r", string.Empty).Replace("\n", string.Empty).Trim();
		}

		/// <summary>
		/// Returns the response string with this <see cref="Response">Response</see> object.
		/// </summary>
		/// <returns>The response string returned by the server.</returns>
		public override string ToString()
		{
			return _response;
		}
	}
}
