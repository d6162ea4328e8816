using System.Collections.Generic;

namespace LanneDor.Meltenex
{
	/// <summary>
	/// Reply to a request: an application number, a status code, descriptions and errors.
	/// </summary>
	public class Response
	{
		public string applicationNumber;

		public string statusCode;

		/// <summary>
		/// Starts empty, so readers can add to it without a null check.
		/// </summary>
		public List<string> statusCodeDescription = new List<string>();

		public List<string> Errors;
	}
}
