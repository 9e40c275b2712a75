namespace VALRIVIA.Framework.Net.Ftp
{
	using System;

	/// <summary>
	/// The result of one command: the command line sent and the server's final reply.
	/// </summary>
	public class Invoke
	{
		private string _request;
		private Response _response;

		/// <summary>
		/// Gets the command line that was sent.
		/// </summary>
		public string Request
		{
			get { return _request; }
		}

		/// <summary>
		/// Gets the final reply of the server.
		/// </summary>
		public Response Response
		{
			get { return _response; }
		}

		/// <summary>
		/// Constructs a new instance of this class.
		/// </summary>
		/// <param name="request">The command line that was sent.</param>
		/// <param name="response">The final reply of the server.</param>
		public Invoke(string request, Response response)
		{
			_request = request;
			_response = response;
		}
	}
}
