using System;

namespace Pelvera.Application.Logging
{
	/// <summary>
	/// Provides header names and their values that can be logged in the header area of
	/// the error logs.
	/// </summary>
	public struct LogHeader
	{
		/// <summary>
		/// String value that stores the name of the log header
		/// </summary>
		public string HeaderName;
		/// <summary>
		/// String value that stores the value of the log header
		/// </summary>
		public string HeaderValue;

		#region Constructors
		/// <summary>
		/// LogHeader constructor
		/// </summary>
		/// <param name="headerName">Name of the header</param>
		/// <param name="headerValue">Value of the header</param>
		public LogHeader(string headerName, string headerValue)
		{
			// A struct, so copies carry their own name and value; either may be null.
			HeaderName = headerName;
			HeaderValue = headerValue;
		}
		#endregion
	}
}
