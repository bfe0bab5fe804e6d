using System;
using System.IO;
using System.Text;
using System.Collections;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace Pelvera.Application.Logging
{
	/// <summary>
	/// Summary description for ErrorLogWriter.
	/// </summary>
	internal partial class ErrorLogWriter : IErrorLogWriter
	{
		#region Member Variables

		string _errorLogPath;
		string _productName;
		string _productLongName;
		string _version;
		ArrayList _logHeaders;

		/// <summary>
		/// The stream and writer live only for one open and close cycle; they are opened and closed
		/// around every write.
		/// </summary>
		FileStream errorStream;
		StreamWriter errorStreamWriter;
		DateTime currentTime;

		string formatString;
		/// <summary>
		/// True once the existing file's header block has been checked or written; any header field
		/// change resets it so the next open checks again.
		/// </summary>
		bool isHeaderAvailable;
		/// <summary>
		/// CreateNew for a missing file, Create to overwrite a file whose header no longer matches,
		/// Append when the header is current.
		/// </summary>
		FileMode fileMode;
		#endregion
		/// <summary>
		/// Constructs a Basic ErrorLogWriter object that filters all exception details
		/// and writes only the details that user specifies in the web.config file.
		/// </summary>
		/// <remarks>Note: If Errorlog writing is disabled than entire information 
		/// specified for writing the ErrorLog will be filtered by the 
		/// ErrorLogger class.</remarks>
		public ErrorLogWriter()
		{
			_errorLogPath = null;
			_productName = null;
			_version = null;
			_logHeaders = null;
			errorStream =null;
			errorStreamWriter = null;
			// Each write uses its own DateTime.Now, not this value.
			currentTime = DateTime.Now;
			formatString = "MM/dd/yyyy HH:mm:ss";

			this.isHeaderAvailable= false;
			fileMode = FileMode.CreateNew;
		}

		/// <summary>
		/// Gets or Sets the directory path of the ErrorLog file. If directory path doesnt exist 
		/// then it is created.
		/// </summary>
		///<remarks>Note: If Errorlog writing is disabled than entire information 
		/// specified for writing the ErrorLog will be filtered by the 
		/// ErrorLogger class. Hence changing the ErrorLog path will have no effect.</remarks>
		public virtual string ErrorLogPath
		{
			get
			{
				return _errorLogPath;
			}
			set
			{
				try
				{
					// The path is compared case-insensitively, so a value differing only in case
					// is ignored. On a first or changed path the directory and file are created
					// once at once, so an unusable path fails here and not on the first log entry.
					if(null == _errorLogPath ||
						string.Compare(_errorLogPath, value,true) != 0)
					{
						_errorLogPath = value;

						isHeaderAvailable = false;
						fileMode = System.IO.FileMode.CreateNew;

						OpenStreamWriter();
						CloseStreamWriter();
					}
				}
				catch (HeaderCheckingFailedException )
				{
					// Rethrown as is so header check failures are not hidden inside
					// FileOpenFailedException.
					throw;
				}
				catch (Exception ex )
				{
					// Every other open failure is wrapped and keeps only the message.
					throw new FileOpenFailedException(ex.Message);
				}
			}
		}
		/// <summary>
		/// Gets a full path of the log file
		/// </summary>
		public virtual string ErrorLogFile
		{
			get
			{
				// The file name is built from the product name, e.g. path C:\Logs and product Foo
				// give C:\Logs\FooErrorLog.txt. A null product name gives just ErrorLog.txt.
				return string.Format("{0}\\{1}ErrorLog.txt", ErrorLogPath, ProductName);
			}
		}
		/// <summary>
		/// Gets or sets the short name of the name to be logged in the 
		/// ErrorLog file header
		/// </summary>
		///<remarks>If ProductName value is changed after the log file is created, a seperator line "-------..." 
		/// is added to identify the changes made in the system and the log file is rearranged. 
		/// Also be sure that value is not null or empty.
		/// Error message is logged if ProductName is null or empty.
		/// Note: If Errorlog writing is disabled than entire information 
		/// specified for writing the ErrorLog will be filtered by the 
		/// ErrorLogger class. Hence changing the ProductName will have no effect.</remarks>
		public virtual string ProductName
		{
			get
			{
				return _productName;
			}
			set
			{
				// Clearing the flag makes the next open recheck the header against the new value.
				isHeaderAvailable= false;
				_productName = value;
			}
		}
		/// <summary>
		/// Gets or sets the long name of the name to be logged in the 
		/// ErrorLog file header
		/// </summary>
		///<remarks>If ProductLongName value is changed after the log file is created, a seperator line"-------..."
		///is added to identify the changes made in the system and the log file is rearranged.
		/// Also be sure that value is not null or empty.  
		/// Error message is logged if ProductLongName is null or empty.
		/// Note: If Errorlog writing is disabled than entire information 
		/// specified for writing the ErrorLog will be filtered by the 
		/// ErrorLogger class. Hence changing the ProductLongName will have no effect.</remarks>
		public virtual string ProductLongName
		{
			get
			{
				return _productLongName;
			}
			set
			{
				isHeaderAvailable= false;
				_productLongName = value;
			}
		}
		/// <summary>
		/// Gets or sets the version of the product to be logged in the 
		/// ErrorLog file header.
		/// </summary>
		///<remarks>If Version value is changed after the log file is created, a seperator line"-------..."
		///is added to identify the changes made in the system and the log file is rearranged.
		/// Also be sure that value is not null or empty.  
		/// Error message is logged if Version is null or empty.
		/// Note: If Errorlog writing is disabled than entire information 
		/// specified for writing the ErrorLog will be filtered by the 
		/// ErrorLogger class. Hence changing the Version will have no effect.</remarks>
		public virtual string  Version
		{	
			get
			{
				return _version;
			}
			set
			{
				isHeaderAvailable= false;
				_version = value;
			}
		}
		/// <summary>
		/// Gets or sets the list of custom headers to be logged in the 
		/// ErrorLog file header.
		///  </summary>        
		///<remarks>If LogHeaders value is changed after the log file is created, a seperator line 
		/// "-------..." is added to identify the changes made in the system and the log file is rearranged.
		/// Note: If Errorlog writing is disabled than entire information 
		/// specified for writing the ErrorLog will be filtered by the 
		/// ErrorLogger class. Hence changing the LogHeaders will have no effect.</remarks> 
		public virtual System.Collections.ArrayList LogHeaders
		{
			get
			{
				if(null != _logHeaders)
				{
					// The caller receives a shallow copy; changing that list does not change the
					// stored headers.
					return _logHeaders.Clone() as ArrayList;
				}
				return null;
			}
			set
			{
				if(null != value)
				{
					if(null != _logHeaders)
					{
						// Clear empties the old list before the new copy replaces it.
						_logHeaders.Clear();
						// Only replacing an existing list clears the flag; the first assignment
						// does not, and a null value is ignored, so headers cannot be removed this
						// way.
						_logHeaders = value.Clone() as ArrayList;
						isHeaderAvailable= false;
					}
					else
					{
						// The list is copied, so later changes to the caller's list are not seen.
						_logHeaders = new ArrayList(value);
					}
				}
			}
		}

		#region Write To Log
		/// <summary>
		/// Writes exception details along with custom information to the error log.
		/// </summary>
		/// <param name="moduleName">Name of the module where the error occured.</param>
		/// <param name="functionName">Name of the function where the error occured.</param>
		///<param name="errorLineNo">Line where the error had occured.</param>
		///<param name="errorNo">Error number returned by the system.</param>
		///<param name="description">Text that describes why the error had occured.</param>
		/// <param name="errorMessages">One or more strings that describe the exception that has occured.</param>
		[return: MarshalAs (UnmanagedType.U1)]
		public virtual bool WriteToLog(string moduleName, string functionName, string errorLineNo, 
			string errorNo, string description, params object[] errorMessages)
		{
			// Stays false only when the writer could not be created; open or write failures throw
			// instead.
			bool isSuccess = false;
			try
			{
				OpenStreamWriter();
				if(null != errorStreamWriter)
				{
					StringBuilder sb = new StringBuilder();
					DateTime currentTime = DateTime.Now;

					// Fixed-width columns: a 20 wide timestamp, then 40 wide module and function
					// names, all tab separated.
					sb.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}\t", currentTime);
					sb.AppendFormat("{0,-40}\t{1,-40}\t", moduleName, functionName);
					sb.AppendFormat("{0}\t{1}\t{2}\t", errorLineNo, errorNo, description);
					if(null != errorMessages)
					{
						for(int i=0;i< errorMessages.Length;i++)
						{
							string errMsg;
							if(null != errorMessages[i])
							{
								errMsg= errorMessages[i].ToString();
							}
							else
							{
								// A null message is written as a single space so the tab columns
								// stay aligned.
								errMsg =" ";
							}
							sb.AppendFormat("{0}\t", errMsg);
						}
					}
					// Flushing before the finally block's close makes sure the entry reaches the
					// file even if closing fails.
					errorStreamWriter.WriteLine(sb.ToString());
					errorStreamWriter.Flush();
					isSuccess = true;
				}
			}
			catch(Exception ex) 
			{
				// Failures from opening, header checking or writing are all reported as
				// LogEntryWritingFailedException with only the message kept.
				throw new LogEntryWritingFailedException(ex.Message);
			}
			finally
			{
				// The file is closed after each entry so it is never held open between writes.
				CloseStreamWriter();
			}
			return isSuccess;
		}
		/// <summary>
		/// Writes custom information to the error log.
		/// </summary>
		/// <param name="moduleName">Name of the module where the error occured.</param>
		/// <param name="functionName">Name of the function where the error occured.</param>
		/// <param name="errorMessages">One or more strings that describe the exception that has occured.</param>
		[return: MarshalAs (UnmanagedType.U1)]
		public virtual bool WriteToLog(string moduleName, string functionName, params object[] errorMessages)
		{
			// Same entry layout as the overload above, but without the line, number and
			// description columns.
			bool isSuccess = false;
			try
			{
				OpenStreamWriter();
				if(null != errorStreamWriter)
				{
					StringBuilder sb = new StringBuilder();
					DateTime currentTime = DateTime.Now;

					sb.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}\t", currentTime);
					sb.AppendFormat("{0,-40}\t{1,-40}\t", moduleName, functionName);
					if(null != errorMessages)
					{
						for(int i=0;i< errorMessages.Length;i++)
						{
							string errMsg;
							if(null != errorMessages[i])
							{
								errMsg= errorMessages[i].ToString();
							}
							else
							{
								errMsg =" ";
							}
							sb.AppendFormat("{0}\t", errMsg);
						}
					}
					errorStreamWriter.WriteLine(sb.ToString());
					errorStreamWriter.Flush();
					isSuccess = true;
				}
			}
			catch(Exception ex) 
			{
				throw new LogEntryWritingFailedException(ex.Message);
			}
			finally
			{
				CloseStreamWriter();
			}
			return isSuccess;
		}
		/// <summary>
		/// Writes exception details along with custom information to the error log.
		/// </summary>
		/// <param name="moduleName">Name of the module where the error occured.</param>
		/// <param name="functionName">Name of the function where the error occured.</param>
		/// <param name="ex">Exception object through which the details of exception 
		/// are extracted and logged</param>
		[return: MarshalAs (UnmanagedType.U1)]
		public virtual bool WriteToLog(string moduleName, string functionName, Exception ex)
		{
			StringBuilder sb;
			bool isSuccess = false;
			string exceptionMessage,exceptionSource, stackTrace;
			DateTime currentTime;
			try
			{
				OpenStreamWriter();
				if(null != errorStreamWriter)
				{
					sb = new StringBuilder();
					currentTime = DateTime.Now;

					sb.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}\t", currentTime);
					sb.AppendFormat("{0,-40}\t{1,-40}\t", moduleName, functionName);
					// A null exception still writes a line with just the timestamp, module and
					// function.
					if(null!=ex)
					{
						if(null != ex.StackTrace)
						{
							// Newlines in the stack trace are turned into spaces so one exception
							// stays on one log line; carriage returns are left in.
							stackTrace = ex.StackTrace.Replace('\n', ' ');
						}
						else
						{
							stackTrace = "";
						}
						if(null != ex.Message)
						{
							exceptionMessage= ex.Message;
						}
						else
						{
							exceptionMessage ="";
						}
						if(null != ex.Source)
						{
							exceptionSource = ex.Source;
						}
						else
						{
							exceptionSource = "";
						}
						// Source, message and stack trace fill the last three columns, with no
						// trailing tab.
						sb.AppendFormat("{0}\t{1}\t{2}", exceptionSource, exceptionMessage, stackTrace);
					}
					errorStreamWriter.WriteLine(sb.ToString());
					errorStreamWriter.Flush();
					isSuccess = true;
				}
			}
			catch(Exception writeException) 
			{
				throw new LogEntryWritingFailedException(writeException.Message);
			}
			finally
			{
				CloseStreamWriter();
			}

			return isSuccess;
		}
		/// <summary>
		/// Writes a custom message to the error log.
		/// </summary>
		/// <param name="moduleName">Name of the module where the error occured.</param>
		/// <param name="functionName">Name of the function where the error occured.</param>
		/// <param name="errorMessage">String that describes the error.</param>
		[return: MarshalAs (UnmanagedType.U1)]
		public virtual bool WriteToLog(string moduleName, string functionName, string errorMessage)
		{
			StringBuilder sb;
			bool isSuccess = false;
			DateTime currentTime;
			try
			{
				OpenStreamWriter();
				if(null != errorStreamWriter)
				{
					sb = new StringBuilder();
					currentTime = DateTime.Now;

					sb.AppendFormat("{0,-20:MM/dd/yyyy HH:mm:ss}\t", currentTime);
					// The message is written as the last column without a trailing tab; a null
					// message leaves it empty.
					sb.AppendFormat("{0,-40}\t{1,-40}\t{2}", moduleName, functionName, errorMessage);

					errorStreamWriter.WriteLine(sb.ToString());
					errorStreamWriter.Flush();
					isSuccess = true;
				}
			}
			catch(Exception ex) 
			{
				throw new LogEntryWritingFailedException(ex.Message);
			}
			finally
			{
				CloseStreamWriter();
			}
			return isSuccess;
		}

		/// <summary>
		/// This function creates the new stream to write the log entry. If the error log path
		/// does not exist, creates the new directory path. If either custom log headers or
		/// product specific variables are changed then checks whether the Header information
		/// is correct or not. If the header information is not correct then file stream is
		/// opened in  CreationMode, and then object is initialized.
		/// </summary>
		private void OpenStreamWriter()
		{
			// A missing directory means any earlier header state is stale, so the file will be
			// created new.
			if(!Directory.Exists(ErrorLogPath))
			{
				Directory.CreateDirectory(ErrorLogPath);
				isHeaderAvailable= false;
				fileMode = System.IO.FileMode.CreateNew;
			}
			if(File.Exists(ErrorLogFile))
			{
				if(!isHeaderAvailable)
				{
					// The header check runs only once per change of path or header field; after
					// that the file is appended to.
					isHeaderAvailable = CheckLogFileHeaders();
				}
				// A file whose header does not match is overwritten by Create, so earlier entries
				// in it are lost.
				fileMode = (!isHeaderAvailable)?System.IO.FileMode.Create: System.IO.FileMode.Append;
			}
			else
			{
				isHeaderAvailable= false;
				fileMode = System.IO.FileMode.CreateNew;
			}
			// CreateNew throws if the file has appeared since the Exists check; callers wrap that
			// error.
			errorStream = new FileStream(ErrorLogFile, fileMode,FileAccess.Write);
			if(null != errorStream)
			{
				this.errorStreamWriter = new StreamWriter(errorStream);				
				// The header block is written first to a new or overwritten file, so every entry
				// follows a header that matches the current settings.
				if(null != errorStreamWriter && !isHeaderAvailable)
				{
					//write Headers along with a seperator line in dashes
					WriteHeaders();
				}
			}
		}
		#endregion
	}
}
