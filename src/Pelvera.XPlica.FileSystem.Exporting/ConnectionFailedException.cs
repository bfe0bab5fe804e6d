using System;
using System.Resources;
using Pelvera.Application.Logging;
using Pelvera.XPlica;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>The exception for failed connection.
	/// </summary>
	public class ConnectionFailedException : ApplicationException
	{
		/// <summary>Initializes a new instance of the ConnectionFailedException class with a specified error message.
		/// </summary>
		/// <param name="message">The error message that describes the exception.</param>
		public ConnectionFailedException(string message) : base(message)
		{
		}
	}
}
