/*
 * Runs an export of a SharePoint list or item into a folder on disk and can also write a metadata
 * file in CSV, MDB or XLS form. Export() drives one run: OnPrepareExport either opens the source
 * connection or reuses an open one, then the subclass's ExportProcess does the copying, and the
 * result is mapped from ActionResult, CancelExport and an evaluation check. The controller passes
 * itself as the status object to the ExportUIUpdate and MetadataTrack subscribers, so handlers
 * read progress, action names and remarks straight from its properties. The fields sourceWeb,
 * sourceList and the connection flags are shared by every step, and CloseSourceConnection clears
 * them at the end of a run unless LockConnection is set.
 */
using System;
using System.IO;
using System.Collections.Specialized;
using System.Resources;
using System.Runtime.CompilerServices;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Utilities;
using Pelvera.Application.Logging;
using Pelvera.XPlica;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	public abstract partial class ExportController : IMetadataExporter, IMetadataTracker, IExportStructure, IExportStatus, IMetadataExportStatus, IExportSynchronize
	{
		/// <summary>
		/// Handlers receive the controller itself, because UpdateExportUI and TrackMetadata pass
		/// this as the status.
		/// </summary>
		public delegate void StatusUpdateEventHandler(IExportStatus status);
		public delegate void MetadataStatusUpdateEventHandler(IMetadataExportStatus status);

		/// <summary>
		/// Backing delegates for the two events; each stays null while it has no subscriber, and
		/// callers check for that before raising.
		/// </summary>
		private StatusUpdateEventHandler statusUpdateHandler;
		private MetadataStatusUpdateEventHandler metadataStatusHandler;

		/// <summary>
		/// CloseSourceConnection sets these connection objects back to null, and Export's main
		/// block only runs while sourceWeb is non-null.
		/// </summary>
		private protected SPWeb rootWeb;
		private protected SPWeb sourceWeb;
		private protected SPList sourceList;
		/// <summary>
		/// Every catch block in the class logs through this writer, so it must be non-null for
		/// error handling to work.
		/// </summary>
		private protected IErrorLogWriter errorLogWriter;
		/// <summary>
		/// Set to true just before TrackExportProcess runs after a preparation failure.
		/// </summary>
		private protected bool CanTrackExportProcess;
		/// <summary>
		/// Exposed through Remarks and holds the last failure message shown to the user.
		/// </summary>
		private protected string _strRemarks;
		private protected ExportResult exportResult;

		private MetadataColumnList metadataColumnList;
		private IMetadataFileWriter metadataFileWriter;
		private string currentListUrl;
		/// <summary>
		/// CreateMetadataFile combines this flag with the writer's CanWriteMetadata once a writer
		/// exists.
		/// </summary>
		private bool _blnCreateMetadataFile;
		private MetadataFileType _metadataFileFormat;
		private MetadataColumnType _metadataColumns;
		private SourceUrlType _sourceType;
		private StringCollection _selectedInternalNames;
		private bool _blnCreateParentFolder;
		private bool _blnIsCompleted;
		private int _nPercentageCompleted;
		/// <summary>
		/// CanContinueExport reads this code to decide whether a run counts as fatal.
		/// </summary>
		private int _nActionResult;
		private string _strActionDisplayName;
		private string _strSourceUrl;
		private string _strListName;
		private string _strExportPath;
		private string _strServerRelativeUrl;
		private string _strListRelativeUrl;
		private bool _overwriteExisting;
		/// <summary>
		/// While true, OnPrepareExport skips directory creation and opening the connection and only
		/// runs the preparation hooks again.
		/// </summary>
		private bool _isConnectionOpened;
		private bool _lockConnection;
		private bool _bCancelExport;
		/// <summary>
		/// Starts true, so the first Export call builds the metadata writer and opens its file with
		/// CreateNew.
		/// </summary>
		private bool _hasListChanged;
		private string _strActionName;
		private string _strColumnName;
		private string _strMetadataRemarks;
		private bool _enableSynchronize;

		/// <summary>
		/// Subclass hooks. Export calls PrepareExportProcess and GetListItem while preparing,
		/// ExportProcess for the main work, and TrackExportProcess to report failures.
		/// </summary>
		protected abstract SPList GetList();
		protected abstract void GetListItem();
		protected abstract void PrepareExportProcess();
		protected abstract void ExportProcess();
		protected abstract void UpdateExportProcessUI();
		protected abstract void TrackExportProcess();

		/// <summary>
		/// Default settings: create a parent folder, write a CSV metadata file of custom columns,
		/// and overwrite existing files. The writer field is set to null first and then assigned
		/// from the argument on the last line.
		/// </summary>
		public ExportController(IErrorLogWriter errorLogWriter)
		{
			this.errorLogWriter = null;
			metadataColumnList = null;
			metadataFileWriter = null;
			_selectedInternalNames = null;
			statusUpdateHandler = null;
			metadataStatusHandler = null;
			_blnCreateParentFolder = true;
			_blnCreateMetadataFile = true;
			_overwriteExisting = true;
			_metadataFileFormat = MetadataFileType.CSV;
			_metadataColumns = MetadataColumnType.CustomColumns;
			_sourceType = SourceUrlType.Unknown;
			_blnIsCompleted = false;
			_nPercentageCompleted = 0;
			_strSourceUrl = "";
			_strListName = "";
			_strExportPath = "";
			_strServerRelativeUrl = "";
			_strListRelativeUrl = "";
			_isConnectionOpened = false;
			_lockConnection = false;
			_bCancelExport = false;
			_hasListChanged = true;
			currentListUrl = null;
			_strActionName = "";
			_strColumnName = "";
			_strMetadataRemarks = "";
			_nActionResult = 0;
			SetErrorLogWriter(errorLogWriter);
		}

		/// <summary>
		/// With Synchronized accessors, adding and removing handlers lock on the instance.
		/// </summary>
		public event StatusUpdateEventHandler ExportUIUpdate
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				statusUpdateHandler = (StatusUpdateEventHandler)Delegate.Combine(statusUpdateHandler, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				statusUpdateHandler = (StatusUpdateEventHandler)Delegate.Remove(statusUpdateHandler, value);
			}
		}

		/// <summary>
		/// Synchronized locks on the instance, so subscribers run while that lock is held and
		/// cannot change the subscriptions at the same time.
		/// </summary>
		[MethodImpl(MethodImplOptions.Synchronized)]
		protected void OnExportUIUpdate(IExportStatus status)
		{
			if (statusUpdateHandler != null)
			{
				statusUpdateHandler(status);
			}
		}

		public event MetadataStatusUpdateEventHandler MetadataTrack
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				metadataStatusHandler = (MetadataStatusUpdateEventHandler)Delegate.Combine(metadataStatusHandler, value);
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				metadataStatusHandler = (MetadataStatusUpdateEventHandler)Delegate.Remove(metadataStatusHandler, value);
			}
		}

		[MethodImpl(MethodImplOptions.Synchronized)]
		protected void OnMetadataTrack(IMetadataExportStatus status)
		{
			if (metadataStatusHandler != null)
			{
				metadataStatusHandler(status);
			}
		}

		/// <summary>
		/// Once a writer exists, this returns true only if the flag is set and the writer reports
		/// it can write metadata. Before that, it returns the flag alone.
		/// </summary>
		public virtual bool CreateMetadataFile
		{
			get
			{
				if (null != metadataFileWriter)
				{
					return _blnCreateMetadataFile && metadataFileWriter.CanWriteMetadata;
				}
				else
				{
					return _blnCreateMetadataFile;
				}
			}
			set
			{
				_blnCreateMetadataFile = value;
			}
		}

		public virtual MetadataFileType MetadataFileFormat
		{
			get
			{
				return _metadataFileFormat;
			}
			set
			{
				_metadataFileFormat = value;
			}
		}

		public virtual MetadataColumnType MetadataColumns
		{
			get
			{
				return _metadataColumns;
			}
			set
			{
				_metadataColumns = value;
			}
		}

		/// <summary>
		/// The setter replaces the stored names. A null array makes AddRange throw, which is logged
		/// and leaves the collection empty. The getter returns a copy, or null rather than an empty
		/// array when no names are stored.
		/// </summary>
		public virtual string[] SelectedInternalNames
		{
			set
			{
				try
				{
					if (null == _selectedInternalNames)
					{
						_selectedInternalNames = new StringCollection();
					}
					if (null != _selectedInternalNames)
					{
						_selectedInternalNames.Clear();
						_selectedInternalNames.AddRange(value);
					}
				}
				catch (Exception e)
				{
					errorLogWriter.WriteToLog("ExportController", "SelectedInternalNames", e);
				}
			}
			get
			{
				string[] strReturnValues = null;
				try
				{
					int nCount = 0;
					if (null != _selectedInternalNames)
					{
						nCount = _selectedInternalNames.Count;
						if (nCount > 0)
						{
							strReturnValues = new string[nCount];
							_selectedInternalNames.CopyTo(strReturnValues, 0);
						}
					}
				}
				catch (Exception e)
				{
					errorLogWriter.WriteToLog("ExportController", "SelectedInternalNames", e);
				}
				return strReturnValues;
			}
		}

		/// <summary>
		/// Raises MetadataTrack only when there is a subscriber.
		/// </summary>
		public virtual void TrackMetadata()
		{
			if (null != metadataStatusHandler)
			{
				OnMetadataTrack(this);
			}
		}

		public virtual bool CreateParentFolder
		{
			get
			{
				return _blnCreateParentFolder;
			}
			set
			{
				_blnCreateParentFolder = value;
			}
		}

		public virtual string ActionName
		{
			get
			{
				return _strActionName;
			}
			set
			{
				_strActionName = value;
			}
		}

		public virtual int ActionResult
		{
			get
			{
				return _nActionResult;
			}
			set
			{
				_nActionResult = value;
			}
		}

		public virtual string Remarks
		{
			get
			{
				return _strRemarks;
			}
		}

		public virtual string ActionDisplayName
		{
			get
			{
				return _strActionDisplayName;
			}
			protected set
			{
				_strActionDisplayName = value;
			}
		}

		public virtual bool IsCompleted
		{
			get
			{
				return _blnIsCompleted;
			}
			protected set
			{
				_blnIsCompleted = value;
			}
		}

		public virtual int PercentageCompleted
		{
			get
			{
				return _nPercentageCompleted;
			}
			protected set
			{
				_nPercentageCompleted = value;
			}
		}

		/// <summary>
		/// Same value as AbsoluteUrl.
		/// </summary>
		public virtual string Source
		{
			get
			{
				return AbsoluteUrl;
			}
		}

		public virtual string ColumnName
		{
			get
			{
				return _strColumnName;
			}
			set
			{
				_strColumnName = value;
			}
		}

		public virtual string MetadataRemarks
		{
			get
			{
				return _strMetadataRemarks;
			}
			set
			{
				_strMetadataRemarks = value;
			}
		}

		public virtual bool EnableSynchronize
		{
			get
			{
				return _enableSynchronize;
			}
			set
			{
				_enableSynchronize = value;
			}
		}

		public string SourceUrl
		{
			get
			{
				return _strSourceUrl;
			}
			set
			{
				_strSourceUrl = value;
			}
		}

		public string ExportPath
		{
			get
			{
				return _strExportPath;
			}
			set
			{
				_strExportPath = value;
			}
		}

		public bool OverwriteExisting
		{
			get
			{
				return _overwriteExisting;
			}
			set
			{
				_overwriteExisting = value;
			}
		}

		/// <summary>
		/// For example, ExportPath "C:\Out" with a connected list titled "Docs" gives
		/// "C:\Out\Docs". With no list, or with CreateParentFolder off, it returns ExportPath
		/// unchanged.
		/// </summary>
		public string ExportFolderPath
		{
			get
			{
				string strReturnValue = null;
				try
				{
					if (CreateParentFolder && null != sourceList)
					{
						strReturnValue = string.Concat(ExportPath, "\\", ListName);
					}
					else
					{
						strReturnValue = ExportPath;
					}
				}
				catch (Exception e)
				{
					errorLogWriter.WriteToLog("ExportController", "ExportFolderPath", e);
					strReturnValue = ExportPath;
				}
				return strReturnValue;
			}
		}

		public string ListName
		{
			get
			{
				try
				{
					if (null != sourceList)
					{
						return sourceList.Title;
					}
					else
					{
						return "";
					}
				}
				catch (Exception e)
				{
					errorLogWriter.WriteToLog("ExportController", "ListName", e);
					return "";
				}
			}
		}

		public string AbsoluteListUrl
		{
			get
			{
				string strExportUrl = null;
				try
				{
					if (null != sourceList && null != sourceList.ParentWeb && null != sourceList.ParentWeb.Url)
					{
						strExportUrl = string.Concat(sourceList.ParentWeb.Url, "/", sourceList.RootFolder.Url);
					}
					else
					{
						strExportUrl = "";
					}
				}
				catch (Exception e)
				{
					errorLogWriter.WriteToLog("ExportController", "AbsoluteListUrl", e);
					strExportUrl = "";
				}
				return strExportUrl;
			}
		}

		public SourceUrlType SourceType
		{
			get
			{
				return _sourceType;
			}
			protected set
			{
				_sourceType = value;
			}
		}

		public SPList SourceList
		{
			get
			{
				return sourceList;
			}
		}

		/// <summary>
		/// Like AbsoluteListUrl, but with ListRelativeUrl appended. Without a connected list it
		/// falls back to SourceUrl, and on an exception it returns "".
		/// </summary>
		public string AbsoluteUrl
		{
			get
			{
				try
				{
					if (null != sourceList && null != sourceList.ParentWeb && null != sourceList.ParentWeb.Url)
					{
						return string.Concat(sourceList.ParentWeb.Url, "/", sourceList.RootFolder.Url, ListRelativeUrl);
					}
					else
					{
						return _strSourceUrl;
					}
				}
				catch (Exception e)
				{
					errorLogWriter.WriteToLog("ExportController", "AbsoluteUrl", e);
					return "";
				}
			}
		}

		public bool IsConnectionOpened
		{
			get
			{
				return _isConnectionOpened;
			}
		}

		public bool LockConnection
		{
			get
			{
				return _lockConnection;
			}
			set
			{
				_lockConnection = value;
			}
		}

		public bool CancelExport
		{
			get
			{
				return _bCancelExport;
			}
			set
			{
				_bCancelExport = value;
			}
		}

		public string MetadataFileName
		{
			get
			{
				string strReturnValue = null;
				if (null != metadataFileWriter && null != metadataFileWriter.FileName)
				{
					strReturnValue = metadataFileWriter.FileName;
				}
				else
				{
					strReturnValue = "";
				}
				return strReturnValue;
			}
		}

		/// <summary>
		/// Does nothing while LockConnection is set, so several exports can share one connection.
		/// If sourceWeb is null, the opened flag stays true.
		/// </summary>
		public void CloseSourceConnection()
		{
			if (IsConnectionOpened && !LockConnection)
			{
				try
				{
					if (null != sourceWeb)
					{
						sourceWeb.Close();
						sourceWeb.Dispose();
						sourceWeb = null;
						sourceList = null;
						rootWeb = null;
						_isConnectionOpened = false;
					}
				}
				catch (Exception e)
				{
					errorLogWriter.WriteToLog("ExportController", "CloseSourceConnection", e);
				}
			}
		}

		/// <summary>
		/// A run resets progress, prepares, exports and flushes metadata, then reports completion.
		/// Exceptions are logged by message only, and the result is still computed afterwards.
		/// </summary>
		public ExportResult Export()
		{
			try
			{
				IsCompleted = false;
				PercentageCompleted = 0;

				OnPrepareExport();
				// When the connection could not be opened, sourceWeb stays null and the whole
				// block is skipped, so IsCompleted stays false, no final UI update is raised and
				// the connection is not closed here.
				if (null != sourceWeb)
				{
					// A connected list whose item could not be resolved (SourceType Unknown) goes
					// to the else branch and is reported as a connection error.
					if (null != sourceList && SourceUrlType.Unknown != SourceType)
					{
						// The metadata writer is only rebuilt when the list changed since the last
						// run.
						if (HasListChanged)
						{
							OnBeginExport();
						}
						ExportProcess();
						FlushMetadataFile();
					}
					else
					{
						_strRemarks = "An error occurred while connecting to source library";
						TrackExportProcess();
					}
					// Reached even when the source was not usable, as long as sourceWeb exists, so
					// the UI still sees 100 percent.
					IsCompleted = true;
					PercentageCompleted = 100;
					UpdateExportUI();
					CloseSourceConnection();
				}
			}
			catch (Exception e)
			{
				errorLogWriter.WriteToLog("ExportController", "Export", e.Message);
			}
			// Order of precedence: a fatal code wins over cancellation, and cancellation wins over
			// the evaluation limit. For example, ActionResult -50 with CancelExport set still
			// gives CouldntContinue.
			if (!CanContinueExport)
			{
				exportResult = ExportResult.CouldntContinue;
			}
			else
			{
				if (CancelExport)
				{
					exportResult = ExportResult.InCompleteByCancellation;
				}
				else if (!EvalRestrictor.get_CanAllowFileExport(TaskType.FileSystem))
				{
					exportResult = ExportResult.InCompleteByEvalLimit;
				}
				else
				{
					exportResult = ExportResult.Complete;
				}
			}
			return exportResult;
		}

		public void SetErrorLogWriter(IErrorLogWriter writer)
		{
			errorLogWriter = writer;
		}

		/// <summary>
		/// Setting this stores the path and derives ListRelativeUrl as the part after the list root
		/// folder. For example "/sites/a/Docs/f/x.txt" with root folder "Docs" gives "/f/x.txt". A
		/// null sourceList or value is caught and logged, leaving the previous ListRelativeUrl in
		/// place.
		/// </summary>
		protected virtual string ServerRelativeUrl
		{
			set
			{
				try
				{
					_strServerRelativeUrl = value;
					int nIndex = _strServerRelativeUrl.IndexOf(sourceList.RootFolder.Url);
					nIndex = sourceList.RootFolder.Url.Length + nIndex;
					_strListRelativeUrl = _strServerRelativeUrl.Substring(nIndex);
				}
				catch (Exception e)
				{
					errorLogWriter.WriteToLog("ExportController", "ServerRelativeUrl", e);
				}
			}
			get
			{
				return _strServerRelativeUrl;
			}
		}

		/// <summary>
		/// Derived in the ServerRelativeUrl setter and appended by AbsoluteUrl.
		/// </summary>
		protected string ListRelativeUrl
		{
			get
			{
				return _strListRelativeUrl;
			}
		}

		protected bool HasListChanged
		{
			get
			{
				return _hasListChanged;
			}
			set
			{
				_hasListChanged = value;
			}
		}

		/// <summary>
		/// The listed ActionResult codes, including the connection failures -50 to -52 set during
		/// preparation, are treated as fatal for the run; any other value, such as -53, still
		/// counts as able to continue.
		/// </summary>
		protected bool CanContinueExport
		{
			get
			{
				switch (_nActionResult)
				{
					case -1002:
					case -1003:
					case -551:
					case -52:
					case -51:
					case -50:
					case -3:
					case -2:
						return false;
				}
				return true;
			}
		}

		/// <summary>
		/// Accessors that give subclasses the shared column list, log writer and metadata writer.
		/// </summary>
		protected MetadataColumnList GetMetadataColumnList()
		{
			return metadataColumnList;
		}

		protected IErrorLogWriter GetErrorLogWriter()
		{
			return errorLogWriter;
		}

		protected IMetadataFileWriter GetMetadataFileWriter()
		{
			return metadataFileWriter;
		}

		/// <summary>
		/// Raises ExportUIUpdate only when there is a subscriber.
		/// </summary>
		private protected void UpdateExportUI()
		{
			if (null != statusUpdateHandler)
			{
				OnExportUIUpdate(this);
			}
		}

		/// <summary>
		/// There are two paths. With an open connection, it prepares again and resolves the item.
		/// Otherwise it creates the export folder and opens the connection, recording codes -50 to
		/// -52 on failure.
		/// </summary>
		private void OnPrepareExport()
		{
			if (IsConnectionOpened)
			{
				PrepareExportProcess();
				GetListItem();
				// Code -53 is not in CanContinueExport's fatal list, so Export can still report
				// Complete.
				if (SourceUrlType.Unknown == SourceType)
				{
					ActionResult = -53;
					_strRemarks = "An error occurred while connecting to source item";
					CanTrackExportProcess = true;
					TrackExportProcess();
				}
			}
			else
			{
				try
				{
					_strActionName = "Preparing to export";
					_strActionDisplayName = "Preparing to export...";
					PrepareExportProcess();
					UpdateExportUI();
					// The export folder is created before connecting, and CreateDirectory also
					// builds any missing parent folders.
					if (!(System.IO.Directory.Exists(ExportPath)))
					{
						System.IO.Directory.CreateDirectory(ExportPath);
					}
					// A false return gives -50, a ConnectionFailedException gives -51, and any
					// other exception gives -52 with its own message as remarks.
					if (!(OpenSourceConnection()))
					{
						ActionResult = -50;
						_strRemarks = "An error occurred while connecting to source library.";
						errorLogWriter.WriteToLog("ExportController", "OnPrepareExport", "Could not open the connection");
					}
				}
				catch (ConnectionFailedException ce)
				{
					ActionResult = -51;
					_strRemarks = "An error occurred while connecting to source library";
					errorLogWriter.WriteToLog("ExportController", "OnPrepareExport", ce.Message);
				}
				catch (Exception e)
				{
					ActionResult = -52;
					_strRemarks = e.Message;
					errorLogWriter.WriteToLog("ExportController", "OnPrepareExport", e.Message);
				}
				finally
				{
					// Runs for any negative ActionResult, whether it was set above or was already
					// negative when this method started.
					if (ActionResult < 0)
					{
						CanTrackExportProcess = true;
						TrackExportProcess();
					}
				}
			}
		}

		/// <summary>
		/// Builds the metadata writer for the chosen format, generates the column list, and opens
		/// the metadata file. Only failures to open the file are reported through MetadataTrack.
		/// </summary>
		private void OnBeginExport()
		{
			bool blnFileCreated = false;
			try
			{
				if (CreateMetadataFile && null != sourceList && null != errorLogWriter)
				{
					// Export only calls this method when HasListChanged is true, so in that flow
					// any existing writer is always closed and replaced.
					if (null == metadataFileWriter || HasListChanged)
					{
						if (null != metadataFileWriter)
						{
							metadataFileWriter.Close();
							metadataFileWriter = null;
						}
						// A format other than these three leaves the writer null, so no column
						// list is built and no file is opened.
						if (MetadataFileType.CSV == MetadataFileFormat)
						{
							metadataFileWriter = new CsvFileWriter(errorLogWriter, this);
						}
						else if (MetadataFileType.MDB == MetadataFileFormat)
						{
							metadataFileWriter = new MdbFileWriter(errorLogWriter, this);
						}
						else if (MetadataFileType.XLS == MetadataFileFormat)
						{
							metadataFileWriter = new XlsFileWriter(errorLogWriter, this);
						}
						if (null != metadataFileWriter)
						{
							// The column list is created once and then regenerated on each
							// rebuild.
							if (null == metadataColumnList)
							{
								metadataColumnList = new MetadataColumnList(errorLogWriter, this);
							}
							_strActionName = "Metadata Column List Generation";
							_strActionDisplayName = "Generating metadata column list...";
							UpdateExportUI();
							// SpecificColumns is tested as a bit flag, and only then are the
							// selected internal names passed in.
							if (0 != (MetadataColumns & MetadataColumnType.SpecificColumns))
							{
								metadataColumnList.GenerateMetadataColumnList(MetadataColumns, sourceList.Fields, SelectedInternalNames);
							}
							else
							{
								metadataColumnList.GenerateMetadataColumnList(MetadataColumns, sourceList.Fields);
							}
							try
							{
								_strActionName = "Metadata File Creation";
								_strActionDisplayName = "Creating metadata file...";
								// Clears the metadata status so subscribers do not see values left
								// over from an earlier file.
								ActionResult = 0;
								_strColumnName = "";
								MetadataRemarks = "";
								UpdateExportUI();
								// The file is created new when the list changed and appended to
								// otherwise, and OverwriteExisting is passed to the writer.
								metadataFileWriter.Open(ExportPath, sourceList.Title, (HasListChanged ? FileMode.CreateNew : FileMode.Append), OverwriteExisting);
								blnFileCreated = true;
							}
							catch (ApplicationException ae)
							{
								// The message of an ApplicationException is shown as metadata
								// remarks without being logged. Other exceptions get a generic
								// remark and a log entry naming the target path.
								MetadataRemarks = ae.Message;
							}
							catch (Exception e)
							{
								MetadataRemarks = "Could not open the metadata file.";
								errorLogWriter.WriteToLog("ExportController", "OnBeginExport", string.Format("'{0}\\{1}.ext' - {2}", ExportPath, sourceList.Title, e.Message));
							}
							finally
							{
								// Subscribers are notified only when opening the file failed.
								if (!blnFileCreated)
								{
									TrackMetadata();
								}
							}
						}
					}
				}
			}
			catch (Exception e)
			{
				// Failures while building the writer or the column list are logged and do not stop
				// the export.
				errorLogWriter.WriteToLog("ExportController", "OnBeginExport", e);
			}
		}
	}
}
