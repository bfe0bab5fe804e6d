using System;
using System.IO;
using System.Collections.Generic;

namespace Pelvera.Application.Logging
{
	/// <summary>
	/// The header block and the closing of the error log file.
	/// </summary>
	internal partial class ErrorLogWriter : IDisposable
	{
		#region Header
		/// <summary>
		/// The header block: product name, long name and version, one line per custom header, then
		/// a separator line of dashes.
		/// </summary>
		private List<string> HeaderLines()
		{
			List<string> lines = new List<string>();
			lines.Add("Product Name: " + _productName);
			lines.Add("Product Long Name: " + _productLongName);
			lines.Add("Version: " + _version);
			if(null != _logHeaders)
			{
				foreach(object header in _logHeaders)
				{
					// A LogHeader gives its name and value; any other item is written as its text.
					lines.Add(header is LogHeader ? ((LogHeader)header).HeaderName + ": " + ((LogHeader)header).HeaderValue
						: Convert.ToString(header));
				}
			}
			lines.Add(new string('-', 80));
			return lines;
		}

		/// <summary>
		/// Tells whether the existing log file starts with the header block of the current settings.
		/// </summary>
		/// <exception cref="HeaderCheckingFailedException">The file cannot be read.</exception>
		private bool CheckLogFileHeaders()
		{
			try
			{
				using(StreamReader reader = new StreamReader(ErrorLogFile))
				{
					foreach(string line in HeaderLines())
					{
						if(line != reader.ReadLine())
						{
							return false;
						}
					}
				}
				return true;
			}
			catch(Exception ex)
			{
				throw new HeaderCheckingFailedException(ex.Message);
			}
		}

		/// <summary>
		/// Writes the header block to the open writer; entries are appended after it from now on.
		/// </summary>
		private void WriteHeaders()
		{
			foreach(string line in HeaderLines())
			{
				errorStreamWriter.WriteLine(line);
			}
			errorStreamWriter.Flush();
			isHeaderAvailable = true;
		}
		#endregion

		#region Close
		/// <summary>
		/// Closes the writer and its stream, if open.
		/// </summary>
		private void CloseStreamWriter()
		{
			if(null != errorStreamWriter)
			{
				// Closing the writer closes the stream under it as well.
				errorStreamWriter.Close();
				errorStreamWriter = null;
			}
			if(null != errorStream)
			{
				errorStream.Close();
				errorStream = null;
			}
		}

		/// <summary>
		/// Releases the log file; the writer may still be used afterwards, as each write opens it again.
		/// </summary>
		public void Dispose()
		{
			CloseStreamWriter();
		}
		#endregion
	}
}
