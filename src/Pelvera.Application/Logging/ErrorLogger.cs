using System;
using System.Runtime.InteropServices;

namespace Pelvera.Application.Logging
{
	/// <summary>
	/// Provides a static interface for logging without directly using the 
	/// individual functions.
	/// </summary>
	/// <remarks>
	/// Logging is disabled if custom ErrorLogWriter component is null.
	/// All logging is disabled if the ErrorLogWriter is not initialized or creation of the 
	/// <see cref="ErrorLogWriter"/> object failed and set to null.
	/// </remarks>
	public class ErrorLogger
	{
		/// <summary>
		/// One static writer is shared across the whole process; setting it replaces the writer for
		/// every caller.
		/// </summary>
		private static IErrorLogWriter _errorLogWriter;

		/// <summary>
		/// Gets/Sets the Error Log Writter
		/// </summary>		
		public static IErrorLogWriter ActiveErrorLogWriter
		{
			get
			{
				return _errorLogWriter;
			}
			set
			{
				_errorLogWriter = value;
			}
		}
		/// <summary>
		/// Creates a new ErrorLogWriter.
		/// </summary>
		public static IErrorLogWriter CreateErrorLogWriter()
		{
			// Replaces the active writer without disposing the one it held before.
			_errorLogWriter = new ErrorLogWriter();
			return _errorLogWriter;
		}
		/// <summary>
		/// Releases the given ErrorLogWriter object.
		/// </summary>
		[return: MarshalAs (UnmanagedType.U1)]
		public static bool CloseErrorLogWriter(IErrorLogWriter errorLogWriter)
		{
			if(null != errorLogWriter)
			{
				// Only this library's ErrorLogWriter can be disposed here; any other
				// implementation returns false and is left as it is.
				ErrorLogWriter errWriter = errorLogWriter as ErrorLogWriter;
				if(null != errWriter)
				{
					errWriter.Dispose();
					// The static active writer is not cleared, so it can still point to the
					// disposed object.
					return true;
				}
			}
			return false;
		}
	}
	/// <summary>
	/// Summary description for HeaderCheckingFailedException.
	/// </summary>
	public class HeaderCheckingFailedException : ApplicationException
	{
		/// <summary>Constructs a HeaderCheckingFailedException object.</summary>
		/// <param name="message">The message that describes the error.</param>
		public HeaderCheckingFailedException(string message) : base(message)
		{
		}
	}

	/// <summary>
	/// Summary description for FileOpenFailedException.
	/// </summary>
	public class FileOpenFailedException : ApplicationException
	{
		public FileOpenFailedException(string message) : base(message)
		{
		}
	}

	/// <summary>
	/// Summary description for LogEntryWritingFailedException.
	/// </summary>
	public class LogEntryWritingFailedException : ApplicationException
	{
		public LogEntryWritingFailedException(string message) : base(message)
		{
		}
	}
}
