/*
 * Exports a SharePoint document library file, or a folder tree, to the local file system,
 * optionally writing one metadata row for each exported file or version. GetListItem resolves
 * SourceUrl into sourceFile, sourceFolder and SourceType, and GetList uses that result.
 * PrepareExportProcess then zeroes the counters, and ExportProcess writes the metadata headers,
 * creates the destination root and hands off to ExportFile or to the recursive ExportFolder. Each
 * item sets ServerRelativeUrl, which recomputes the destination name and folder; DestinationPath
 * and DestinationFile derive from those, plus nDestinationFileVersionID for a per-version
 * subfolder, so the URL must be set before either is read. Progress is a float sum of item shares
 * divided by ProcessIndexMax, and the Track and UIUpdate events hand this object to listeners as
 * the status.
 */
using System;
using System.Collections;

using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.IO;
using System.Collections.Generic;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Utilities;
using Pelvera.Application.Logging;

namespace Pelvera.XPlica.FileSystem.Exporting 
{
	/// <summary>
	/// List item export class
	/// </summary>
	public sealed class LibraryExportController : ExportController, ILibraryExportStructure, ILibraryExportStatus, IExportVersionFilter, ILibraryExportSynchronize
	{
		/// <summary>
		/// When nonzero, and ExportVersion is not LatestVersion, DestinationPath appends
		/// VersionFolderName plus this id. It is zeroed before each version is checked and again at
		/// the end of each file.
		/// </summary>
		private int nDestinationFileVersionID = 0;

		/// <summary>
		/// Rebuilt by CreateMetadataTable whenever headers are rewritten; ExportMetadata does
		/// nothing while it is null.
		/// </summary>
		private LibraryMetadataTable _metadataTable = null;

		/// <summary>
		/// Assigned in WriteMetadataHeaders and reused in ExportMetadata to fill the same default
		/// headers, so headers must be written before any row.
		/// </summary>
		private string sourceUrlHeaderName;
		private string destinationPathHeaderName;
		private string versionHeaderName;


		private int nMaxVersionID = 0;
		private string currentDestinationFolder;
		/// <summary>
		/// Set by GetListItem. For a file source it is the file's parent folder, and ExportFolder
		/// compares against it to recognise the top level.
		/// </summary>
		private SPFolder sourceFolder;
		/// <summary>
		/// Set by GetListItem, then overwritten by ExportFolder with each file it enumerates.
		/// </summary>
		private SPFile sourceFile;


		public LibraryExportController(IErrorLogWriter errorLogWriter) : base(errorLogWriter)
		{
		}

		#region Data members, automatically implemeted properties

		private FolderStructureType _folderStructure = FolderStructureType.Exact;
		/// <summary>
		/// With LatestVersion, ExportFile skips the version loop and DestinationPath never adds a
		/// version subfolder.
		/// </summary>
		private ExportVersionType _exportVersion = ExportVersionType.LatestVersion;
		private int _exportVersionIDStartingFrom = 0;
		private int _exportVersionIDEndingTo = 0;
		/// <summary>
		/// Prefix of the version subfolder: version 3 under "C:\Out\MyLib" goes to
		/// "C:\Out\MyLib\v3".
		/// </summary>
		private string _versionFolderName = "v";
		/// <summary>
		/// When false, no folders or files are written; only metadata rows and progress are
		/// produced.
		/// </summary>
		private bool _exportPhysicalFile = true;


		private string _strDestinationFileName;
		private string _strDestinationFolder;
		private string _strDestinationPath;
		private string _strDestinationFile;

		/// <summary>
		/// Number of direct files and subfolders of the source, or 1 for a single file; the divisor
		/// of the percentage.
		/// </summary>
		private int _nProcessIndexMax = 0;
		/// <summary>
		/// Running sum of the fractional shares handed down through ExportFolder and ExportFile.
		/// </summary>
		private float _fProcessIndex = 0;




		private string _strDestination;

		/// <summary>
		/// Held in bytes; Size reports it in KB.
		/// </summary>
		private long _nFileSize = 0;
		private int _nFileVersionID = 0;

		/// <summary>
		/// Totals accumulate through GetSizeFromBytesToKB, so every nonempty file adds at least 1
		/// KB.
		/// </summary>
		private double _nTotalSize = 0;
		private double _nExportedSize = 0;
		private int _nTotalFiles = 0;
		private int _nFilesExported = 0;
		private int _nTotalFileVersions = 0;
		private int _nFileVersionsExported = 0; 
		private int _nTotalFolders = 0;
		private int _nFoldersCreated = 0;
		private int _nFilesIgnored = 0;
		private int _nFilesOverwritten = 0;


		/// <summary>
		/// Enable/disable synchronization of Created Date, for file export
		/// </summary>
		private bool _synchronizeCreatedDate = false;
		/// <summary>
		/// Enable/disable synchronization of Modified Date, for file export
		/// </summary>
		private bool _synchronizeModifiedDate = false;


		#endregion Data members, automatically implemeted properties


		#region ILibraryExportStructure Members
		public FolderStructureType FolderStructure
		{
			get
			{
				return _folderStructure;
			}
			set
			{
				_folderStructure = value;
			}
		}
		#endregion ILibraryExportStructure Members

		#region ILibraryExportStatus Members
		public override string Source
		{
			get
			{
				return base.AbsoluteUrl;
			}
		}

		public string Destination
		{
			get
			{
				// Holds whichever path was set last: a folder by CreateFolder, a file by
				// WriteFile, or DestinationFile by UpdateExportProcessUI.
				return _strDestination;
			}
		}
		/// <summary>
		/// Size in KB
		/// </summary>
		public int Size
		{
			get
			{
				// Bytes become whole KB with truncation: 5000 bytes gives 4, any size from 1 to
				// 1024 gives 1, and zero or negative gives 0.
				int nSize;

				if (_nFileSize <= 0)
				{
					nSize = 0;
				}
				else
				{
					if (_nFileSize > 1024)
					{
						nSize = (int)(_nFileSize / 1024);
					}
					else
					{// rounds off to 1 KB
						nSize = 1;
					}
				}

				return nSize;
			}
		}

		public int VersionID
		{
			get
			{
				return _nFileVersionID;
			}
		}

		public string Metadata
		{
			get
			{
				return base.MetadataRemarks;
			}
		}
		#endregion ILibraryExportStatus Members

		#region ILibraryExportStatistics Members
		/// <summary>
		/// Size in KB
		/// </summary>
		public double TotalSize
		{
			get
			{
				return _nTotalSize;
			}
		}

		/// <summary>
		/// Size in KB
		/// </summary>
		public double ExportedSize
		{
			get
			{
				return _nExportedSize;
			}
		}

		public int TotalFiles
		{
			get
			{
				return _nTotalFiles;
			}
		}

		public int FilesExported
		{
			get
			{
				return _nFilesExported;
			}
		}

		public int TotalFileVersions
		{
			get
			{
				return _nTotalFileVersions;
			}
		}

		public int FileVersionsExported
		{
			get
			{
				return _nFileVersionsExported;
			}
		}

		public int TotalFolders
		{
			get
			{
				return _nTotalFolders;
			}
		}

		public int FoldersCreated
		{
			get
			{
				return _nFoldersCreated;
			}
		}

		public int FilesIgnored
		{
			get
			{
				return _nFilesIgnored;
			}
		}

		public int FilesOverwritten
		{
			get
			{
				return _nFilesOverwritten;
			}
		}
		#endregion ILibraryExportStatistics Members

		#region IExportVersionFilter Members
		public int ExportVersionIDStartingFrom
		{
			get
			{
				return _exportVersionIDStartingFrom;
			}
			set
			{
				_exportVersionIDStartingFrom = value;
			}
		}

		public int ExportVersionIDEndingTo
		{
			get
			{
				return _exportVersionIDEndingTo;
			}
			set
			{
				_exportVersionIDEndingTo = value;
			}
		}
		#endregion IExportVersionFilter Members

		#region ILibraryExportSynchronize Members

        /// <summary>
        /// Enable/disable synchronization of Created Date, for file export
        /// </summary>
        public bool SynchronizeCreatedDate
		{            
            get
			{
                return _synchronizeCreatedDate;
			}
			set
			{
                _synchronizeCreatedDate = value;
			}
		}

		/// <summary>
		/// Enable/disable synchronization of Modified Date, for file export
		/// </summary>
		public bool SynchronizeModifiedDate
		{            
            get
			{
                return _synchronizeModifiedDate;
			}
			set
			{
                _synchronizeModifiedDate = value;
			}
		}
		#endregion ILibraryExportSynchronize Members

		public ExportVersionType ExportVersion
		{
			get
			{
				return _exportVersion;
			}
			set
			{
				_exportVersion = value;
			}
		}
		public string VersionFolderName
		{
			get
			{
				return _versionFolderName;
			}
			set
			{
				_versionFolderName = value;
			}
		}

		public bool ExportPhysicalFile
		{            
            get
			{
                return _exportPhysicalFile;
			}
			set
			{
                _exportPhysicalFile = value;
			}
		}

		protected override string ServerRelativeUrl
		{
			set
			{
				try
				{
					// The base setter runs first; ListRelativeUrl is then split at its last slash
					// into the destination file name and folder.
					base.ServerRelativeUrl = value;

					// Example: with ListRelativeUrl "MyLib/Sub/Doc.docx" and ExportFolderPath
					// "C:\Out\", the name becomes "Doc.docx" and the folder "C:\Out\MyLib\Sub".
					int iSlashIndex = ListRelativeUrl.LastIndexOf('/');
					// fileNameStart is never below zero because LastIndexOf returns -1 at the
					// lowest. When there is no slash, the whole URL is used as the name.
					int fileNameStart = iSlashIndex + 1;
			
					if (fileNameStart >= 0)
					{
						_strDestinationFileName = ListRelativeUrl.Substring(fileNameStart); // for example, NewDocument.doc
					}
					else
					{// to vanish the warning
						_strDestinationFileName = "";
					}
			
					// Without a slash, the destination folder is the export root itself.
					if (iSlashIndex >= 0)
					{
						_strDestinationFolder = ExportFolderPath + ListRelativeUrl.Substring(0, iSlashIndex); // for example, MyLib
						_strDestinationFolder = _strDestinationFolder.Replace('/', '\\');
					}
					else
					{
						_strDestinationFolder = ExportFolderPath.Replace('/', '\\');
					}
				}
				catch (Exception exp)
				{
					// On failure the previous destination name and folder stay in place.
					errorLogWriter.WriteToLog("LibraryExportController", "ServerRelativeUrl", exp);
				}
			}
		}

		private int ProcessIndexMax
		{
			get
			{
				return _nProcessIndexMax;
			}
			set
			{
				_nProcessIndexMax = value;
			}
		}

		private float ProcessIndex
		{
			get
			{
				return _fProcessIndex;
			}
			set
			{
				_fProcessIndex = value;
				// The fraction is rounded to two places, then scaled and truncated: 3 of 4 gives
				// 0.75, so 75.
				PercentageCompleted = (int)(Math.Round((ProcessIndex / ProcessIndexMax),2) * 100);

			}
		}

		private string DestinationFileName
		{
			get
			{
				return _strDestinationFileName;
			}
		}

		/// <summary>
		/// Falls back to ExportFolderPath until ServerRelativeUrl has been set at least once.
		/// </summary>
		private string DestinationFolder
		{
			get
			{
				string strDestinationFolder;

				if (null != _strDestinationFolder)
				{
					strDestinationFolder = _strDestinationFolder;
				}
				else
				{
					strDestinationFolder = ExportFolderPath;
				}

				return strDestinationFolder;
			}
		}

		private string DestinationPath
		{
			get
			{
				// Example: AllVersions, version id 3 and folder "C:\Out\MyLib" give
				// "C:\Out\MyLib\v3". LatestVersion or an id of zero yields the folder itself.
				if (ExportVersion != ExportVersionType.LatestVersion && 
					nDestinationFileVersionID != 0)
				{
					_strDestinationPath = string.Format("{0}\\{1}{2}", DestinationFolder, VersionFolderName, nDestinationFileVersionID);
				}
				else
				{
					_strDestinationPath = DestinationFolder;
				}

				return _strDestinationPath;
			}
		}

		private string DestinationFile
		{
			get
			{
				// An empty name, as for a URL with nothing after its last slash, makes the file
				// path the same as the destination path.
				if (DestinationFileName.Trim().Length == 0)
				{
					return DestinationPath;
				}
				else
				{
					return string.Format("{0}\\{1}", DestinationPath, DestinationFileName);
				}
			}
		}

		protected override SPList GetList()
		{
			try
			{
				// This runs first because it sets sourceFolder and SourceType, which both the list
				// lookup and ExportProcess depend on.
				GetListItem();

				if (null != sourceFolder && sourceFolder.Exists)
				{
					// The list is found through the folder's containing library id. Null is
					// returned when the folder is missing, when no list is found, or when an
					// exception has been logged.
					SPList list = sourceWeb.Lists.GetList(sourceFolder.ContainingDocumentLibrary, false);
                    
					if (null != list)
					{
						return list;
					}
				}
				else
				{
					errorLogWriter.WriteToLog("LibraryExportController", "GetList", string.Format("Given source url not valid-{0}", SourceUrl));
				}
			}
			catch (Exception exp)
			{
				errorLogWriter.WriteToLog("LibraryExportController", "GetList", exp);
			}

			return null;
		}

		protected override void GetListItem()
		{
			// These are reset first, so a failed lookup leaves SourceType Unknown and
			// ExportProcess only logs.
			sourceFolder = null;
			sourceFile = null;
			SourceType = SourceUrlType.Unknown;
	
			try 
			{
				if (null != sourceWeb)
				{
                    // The URL is tried as a file first; for a file its parent folder is kept, so
                    // GetList can still reach the library.
                    sourceFile = sourceWeb.GetFile(SourceUrl);

                    if (null != sourceFile && sourceFile.Exists)// Found a file
                    {
                        SourceType = SourceUrlType.File;
                        sourceFolder = sourceFile.ParentFolder;
                    }
                    else
                    {
                        // Only when no file exists is the same URL tried as a folder.
                        sourceFolder = sourceWeb.GetFolder(SourceUrl);

                        if (null != sourceFolder && sourceFolder.Exists)// Found a folder
                        {
                            SourceType = SourceUrlType.Folder;
                        }
                    }
		        }
				else
				{
					errorLogWriter.WriteToLog("LibraryExportController", "GetListItem", "targetWeb is NULL");
				}
	        }
			catch (Exception exp)
			{
				errorLogWriter.WriteToLog("LibraryExportController", "GetListItem", exp.Message);
			}
		}

		protected override void PrepareExportProcess()
		{
			// Resets the per-run status and every statistic, so a reused controller reports each
			// run from zero.
			this.ActionResult = 0;

			_strDestination = ExportPath;

			_nFileSize = 0;
			_nFileVersionID = 0;
			_strRemarks = "";

			nMaxVersionID = 0;
			currentDestinationFolder = ExportPath;


			_nTotalSize = 0;
			_nExportedSize = 0;
			_nTotalFiles = 0;
			_nFilesExported = 0;
			_nTotalFileVersions = 0;
			_nFileVersionsExported = 0; 
			_nTotalFolders = 0;
			_nFoldersCreated = 0;
			_nFilesIgnored = 0;
			_nFilesOverwritten = 0;
		}

		protected override void ExportProcess()
		{
			try
			{
				// Headers and the metadata table are rebuilt only when the list has changed;
				// clearing the flag stops later runs on the same list from writing headers again.
				if (CreateMetadataFile && HasListChanged)
				{
					WriteMetadataHeaders();
					CreateMetadataTable();
					HasListChanged = false;
				}

				nMaxVersionID = 0;
				// nDestinationFileVersionID is zero between files, so DestinationPath here is the
				// unversioned destination folder.
				currentDestinationFolder = DestinationFolder; // just to reinitialize
				if (ExportPhysicalFile)
				{
					// The root is created without tracking, so it is neither counted in
					// FoldersCreated nor reported through Track.
					CreateFolder(DestinationPath, false);
				}

				if (SourceType == SourceUrlType.File)
				{
					if (null != sourceFile && sourceFile.Exists)
					{
						// A single file takes the whole range of 1. ExportFile splits that among
						// its versions, so the percentage reaches 100 once all of them have added
						// their shares.
						ProcessIndexMax = 1;
						ProcessIndex = 0;
						// Export starts only when EvalRestrictor reports an allowed count above
						// zero; ExportFile then increments the exported count for each file.
						if (EvalRestrictor.GetAllowedFilesCount(TaskType.FileSystem) > 0)
						{
 							ExportFile(sourceFile, 1);
						}
					}
					else
					{
						errorLogWriter.WriteToLog("LibraryExportController", "ExportProcess", "targetFile exporting problem");
					}
				}
				else if (SourceType == SourceUrlType.Folder)
				{
					if (null != sourceFolder && sourceFolder.Exists)
					{
						// One progress unit for each direct item. Example: 2 files and 1 subfolder
						// holding 4 files give a maximum of 3; each root file adds 1, each inner
						// file 0.25, which sums to 3.
						ProcessIndexMax = sourceFolder.Files.Count + sourceFolder.SubFolders.Count;
						ProcessIndex = 0;
						// Points the destination at the source folder itself, so DestinationFile
						// names that folder's own directory.
						ServerRelativeUrl = sourceFolder.ServerRelativeUrl;
						_strDestination = DestinationFile;

						// The source folder counts as a folder. In physical mode, CreateFolder
						// with tracking counts a new directory and enables one Track event, which
						// fires just below.
						_nTotalFolders++;
						if (ExportPhysicalFile)
						{
							ActionDisplayName = string.Format("Exporting - '{0}'", DestinationFileName);
							CreateFolder(DestinationFile, true);
						}
						else
						{
							ActionDisplayName = string.Format("Exporting metadata - '{0}'", DestinationFileName);
						}

						// Tracking is enabled here too because metadata-only mode never calls
						// CreateFolder.
						CanTrackExportProcess = true;
						TrackExportProcess();
						UpdateExportProcessUI();

						if (EvalRestrictor.GetAllowedFilesCount(TaskType.FileSystem) > 0)
						{
							ExportFolder(sourceFolder, 1);
						}
					}
					else
					{
						errorLogWriter.WriteToLog("LibraryExportController", "ExportProcess", "targetFolder exporting problem");
					}
				}
				else
				{
					errorLogWriter.WriteToLog("LibraryExportController", "ExportProcess", "SourceUrl Type is not matched");
				}
			}
			catch (Exception exp)
			{
				errorLogWriter.WriteToLog("LibraryExportController", "ExportProcess", exp);
			}
		}

		#region Events

		public delegate void LibraryStatusUpdateEventHandler(ILibraryExportStatus status);

		public event LibraryStatusUpdateEventHandler UIUpdate;

		protected override void UpdateExportProcessUI()
		{
			// Destination is refreshed first, so handlers see the current file or version path
			// rather than the last folder created.
			_strDestination = DestinationFile;

			if (null != UIUpdate)
			{
				UIUpdate(this);
			}
		}

		public event LibraryStatusUpdateEventHandler Track;
		
		protected override void TrackExportProcess()
		{
			// Raises Track once for each time the flag is set. CreateFolder with tracking and
			// WriteFile set it, so each folder creation or file write gives one tracked row, and
			// calls in between do nothing.
			if ((null != Track) && CanTrackExportProcess)
			{
				CanTrackExportProcess = false;
				Track(this);
			}
		}

		#endregion Events

        private bool ExportFolder(SPFolder rootFolder, float fInnerProcessIndex)
		{
			// The top level keeps its share unchanged because ProcessIndexMax already counts its
			// items. Deeper folders split their share evenly, and an empty one returns false so
			// the caller adds the whole share itself.
			if (rootFolder != sourceFolder)
			{
				int nItemCount = rootFolder.Files.Count + rootFolder.SubFolders.Count;
				if (nItemCount > 0)
				{
					fInnerProcessIndex = fInnerProcessIndex/nItemCount;
				}
				else
				{
					return false;
				}
			}
			try
			{
				TrackExportProcess();

                IEnumerator enumFiles = rootFolder.Files.GetEnumerator();
                // Each pass checks EvalRestrictor, cancellation and CanContinueExport, so stopping
                // takes effect between files. Files are processed before subfolders.
                while (EvalRestrictor.get_CanAllowFileExport(TaskType.FileSystem) && !CancelExport && CanContinueExport && enumFiles.MoveNext())
				{
                    sourceFile = enumFiles.Current as SPFile;
                    if (null != sourceFile)
                    {
                        ActionResult = 0;
                        ExportFile(sourceFile, fInnerProcessIndex);
                    }
				}

                IEnumerator enumFolders = rootFolder.SubFolders.GetEnumerator();
                while (EvalRestrictor.get_CanAllowFileExport(TaskType.FileSystem) && !CancelExport && CanContinueExport && enumFolders.MoveNext())
				{
                    SPFolder folder = enumFolders.Current as SPFolder;

                    if (null!= folder)
                    {
                        ActionResult = 0;

                        // Every child resets ServerRelativeUrl and nothing restores it, so it is
                        // set again here for each subfolder before its name is tested.
                        ServerRelativeUrl = folder.ServerRelativeUrl;

                        // Folders named Forms, _t or _w, in any case, are neither exported nor
                        // descended into; their share is still added so progress sums correctly.
                        if (string.Compare(DestinationFileName, "Forms", true) != 0 && string.Compare(DestinationFileName, "_t", true) != 0 && string.Compare(DestinationFileName, "_w", true) != 0)
                        {
                            _nTotalFolders++;
                            if (ExportPhysicalFile)
                            {
                                ActionDisplayName = string.Format("Exporting - '{0}'", DestinationFileName);
                                CreateFolder(DestinationFile, true);
                                TrackExportProcess();
                            }
                            else
                            {
                                ActionDisplayName = string.Format("Exporting metadata - '{0}'", DestinationFileName);
                            }

                            if (ExportFolder(folder, fInnerProcessIndex) == false)// no files inside this folder, otherwise processindex and it's ui will be upadated in while loop of the control flow rootFolder cannot be equal to sourceFolder, to avoid the repeated update of process index
                            {
                                ProcessIndex += fInnerProcessIndex;
                                UpdateExportProcessUI();
                            }
                        }
                        else
                        {
                            ProcessIndex += fInnerProcessIndex;
                        }
                    }
				}
				return true;
			}
			catch (Exception exp)
			{
				errorLogWriter.WriteToLog("LibraryExportController", "ExportFolder", exp);
			}

			return false;
		}

		private void ExportFile(SPFile file, float fInnerProcessIndex)
		{
			try 
			{
                // The file's share is split between its older versions and its current version.
                // Older versions go into version subfolders first, then the current one.
                int versionId = 0;
                nDestinationFileVersionID = 0;
                ServerRelativeUrl = file.ServerRelativeUrl;
				int nSize = (int)file.Length;

				string actionDisplayName;

				if (ExportPhysicalFile)
				{
					actionDisplayName = string.Format("Exporting - '{0}'", DestinationFileName);
				}
				else
				{
					actionDisplayName = string.Format("Exporting metadata - '{0}'", DestinationFileName);
				}
				ActionDisplayName = actionDisplayName;


				if (ExportVersion != ExportVersionType.LatestVersion )
				{					
					SPFileVersion fileVersion = null;
					// The extra slot is for the current version, handled after the loop. Example:
					// share 1 with 3 older versions gives 0.25 each.
					int nInnerVersionsProcessMax = file.Versions.Count + 1;
					if (nInnerVersionsProcessMax > 0)
					{
						fInnerProcessIndex = fInnerProcessIndex/nInnerVersionsProcessMax;
					}

                    IEnumerator enumFileVersions = file.Versions.GetEnumerator();
                    while (!CancelExport && CanContinueExport && enumFileVersions.MoveNext())
					{
						fileVersion = null;
						int nVersionSize = 0;
                        fileVersion = enumFileVersions.Current as SPFileVersion;
                        if(null != fileVersion)
                        {
                            versionId = fileVersion.ID;
                            

                            // Zero resets the path to the unversioned folder when a version is
                            // skipped.
                            nDestinationFileVersionID = 0;
                            nVersionSize = fileVersion.Size;

                            // && binds tighter than ||, so AllVersions matches every version,
                            // while SpecificVersions needs an id inside the inclusive range: start
                            // 2 and end 4 admit 2, 3 and 4.
                            if (ExportVersion == ExportVersionType.AllVersions || 
                            ExportVersion == ExportVersionType.SpecificVersions && 
                            versionId >= ExportVersionIDStartingFrom && 
                            versionId <= ExportVersionIDEndingTo)
                            {
                                // Set before the metadata row and CreateFolder, so both use the
                                // version subfolder path.
                                nDestinationFileVersionID = versionId;
                                _nFileVersionID = versionId;
                                UpdateExportProcessUI();

                                _nTotalFileVersions++;
                                _nFileSize = nVersionSize;
                                _nTotalSize += GetSizeFromBytesToKB(nVersionSize);


                                if (CreateMetadataFile)
                                {
                                    ExportMetadata(file.Item, fileVersion.Properties);
                                }
                                if (ExportPhysicalFile)
                                {
                                    // Creates the version subfolder without tracking, so it is not
                                    // counted in FoldersCreated.
                                    CreateFolder(DestinationPath, false);
                                    WriteFile(fileVersion);
                                }
                            }

                            // Progress advances for every version enumerated, filtered out or not,
                            // so the shares still add up to the file's share.
                            ProcessIndex += fInnerProcessIndex;
                            TrackExportProcess();
                            UpdateExportProcessUI();
                        }
					}
				}

                // Under LatestVersion this id is stored but DestinationPath ignores it, so the
                // current file lands in the plain folder. Under the other types it gets its own
                // version subfolder.
                versionId = file.UIVersion;

				nDestinationFileVersionID = 0;

				if (ExportVersion == ExportVersionType.LatestVersion || 
				ExportVersion == ExportVersionType.AllVersions || 
				ExportVersion == ExportVersionType.SpecificVersions && 
				versionId >= ExportVersionIDStartingFrom && 
				versionId <= ExportVersionIDEndingTo)
				{
					nDestinationFileVersionID = versionId;
					_nFileVersionID = versionId;
					UpdateExportProcessUI();

					_nTotalFiles++;
					_nFileSize = nSize;
					_nTotalSize += GetSizeFromBytesToKB(nSize);

					// A stop requested during the version loop still counts the file in
					// TotalFiles, but skips its metadata and write.
					if (!CancelExport && CanContinueExport)
                    {
                        if (CreateMetadataFile)
                        {
                            ExportMetadata(file.Item, file.Properties);
                        }
                        if (ExportPhysicalFile)
                        {
                            CreateFolder(DestinationPath, false);
                            WriteFile(file);
                        }

                        // Counted once per file whose current version passes the filter, whatever
                        // WriteFile reports, since WriteFile handles its own errors.
                        EvalRestrictor.IncrementExportedFilesCount(TaskType.FileSystem);
                    }

				}

                

                
				ProcessIndex += fInnerProcessIndex;
				TrackExportProcess();
				UpdateExportProcessUI();

				// Cleared so that later path reads outside a file are unversioned.
				nDestinationFileVersionID = 0;
			}
			catch (Exception exp)
			{
				errorLogWriter.WriteToLog("LibraryExportController", "ExportFile", exp.Message);
			}
		}

		private void CreateFolder(string folderPath, bool trackAlreadyExists)
		{
			try 
			{
				// The version and size are cleared so that the tracked row describes the folder,
				// not the last file.
				_strDestination = folderPath;
				
				_nFileVersionID = 0;
				_nFileSize = 0;
				_strRemarks = null;


				ActionResult = -1001;


				// Result 1001 goes with "Folder created successfully" and 1002 with "Folder
				// already exists"; failures set negative codes with their own remarks.
				if (!Directory.Exists(folderPath))
				{
					Directory.CreateDirectory(folderPath);

					ActionResult = 1001; // only this status just to show that folder created or not
					_strRemarks = "Folder created successfully";
				}
				else
				{
					ActionResult = 1002;
					_strRemarks = "Folder already exists";
				}
			}
			catch (System.ArgumentException exp)
			{					
				ActionResult = -1001;
				_strRemarks = "Could not create directory due to invalid characters."; 

				string strDetail = string.Format("Could not create directory due to invalid characters '{0}' - {1}", folderPath, exp.Message);
				errorLogWriter.WriteToLog("LibraryExportController", "CreateFolder", strDetail);
			}
			catch (System.IO.PathTooLongException exp)
			{					
				// This catch comes before the IOException one because PathTooLongException derives
				// from IOException; placed after it, it would never be reached.
				ActionResult = -1001;
				_strRemarks = "Could not create directory as the pathname is longer than the system-defined maximum length.";

				string strDetail2 = string.Format("Could not create directory due to pathname is longer than the system-defined maximum length. '{0}' - {1}", folderPath, exp.Message);
				errorLogWriter.WriteToLog("LibraryExportController", "CreateFolder", strDetail2);
			}
			catch (System.UnauthorizedAccessException exp)
			{					
				ActionResult = -1002;
				_strRemarks = "Could not create directory due to the operating system denies access because of an I/O error or a specific type of security error."; 

				// The HRESULT of the exception is added to the log detail.
				int nDetailedHR = Marshal.GetHRForException(exp);
				string strDetail = string.Format("Could not create directory due to the operating system denies access because of an I/O error or a specific type of security error. '{0}' - [{1}] {2}", folderPath,nDetailedHR, exp.Message);
				errorLogWriter.WriteToLog("LibraryExportController", "CreateFolder", strDetail);
			}
			catch (System.IO.IOException exp) // to log the error messages, and have to export the files further
			{					
				ActionResult = -1003;
				_strRemarks = "Could not create directory due to IO Error."; 

				int nDetailedHR = Marshal.GetHRForException(exp);
				string strDetail = string.Format("Could not create directory due to IO Error. '{0}' - [{1}] {2}", folderPath, nDetailedHR, exp.Message);
				errorLogWriter.WriteToLog("LibraryExportController", "CreateFolder", strDetail);
			}
			catch (Exception exp) // to log the error messages, and have to export the files further
			{					
				ActionResult = -1001;
				_strRemarks = "Could not create directory."; 

				string strDetail = string.Format("Could not create directory '{0}' - {1}", folderPath, exp.Message);
				errorLogWriter.WriteToLog("LibraryExportController", "CreateFolder", strDetail);
			}
			finally
			{
				// Runs on success and failure alike, so a tracked folder is always reported once,
				// but only counted when newly created.
				if (trackAlreadyExists)
				{
					if (ActionResult == 1001)
					{
						_nFoldersCreated++;
					}
					CanTrackExportProcess = true;
				}
			}
			
		}

		private void CreateMetadataTable()
		{
			// The previous table is disposed before replacement, since headers and columns may
			// differ for a changed list.
			if (null != _metadataTable)
			{
				_metadataTable.Dispose();
				_metadataTable = null;
			}

			if (null != errorLogWriter)
			{
				_metadataTable = new LibraryMetadataTable(sourceWeb, errorLogWriter, this);
				// The conversion setting and the column enumerator are set before
				// CreateMetadataTable builds the table.
				_metadataTable.TurnOffUTCConversion = true;

				_metadataTable.MetadataColumnListEnumerator = GetMetadataColumnList().GetEnumerator();
				_metadataTable.CreateMetadataTable();
			}
		}

		/// <summary>
		/// Gives the metadata file its default headers, the source URL, the path the file is
		/// written to (when files are exported) and the version, then the headers of the column
		/// list.
		/// </summary>
		private void WriteMetadataHeaders()
		{
			IMetadataFileWriter writer = GetMetadataFileWriter();
			if (null == writer || null == GetMetadataColumnList())
			{
				return;
			}
			sourceUrlHeaderName = "Source URL";
			destinationPathHeaderName = "Destination Path";
			versionHeaderName = "Version ID";
			writer.AddNewDefaultHeader(sourceUrlHeaderName);
			// The Destination Path header exists only for physical export. ExportMetadata still
			// sets its value, and per the writer interface that only changes a header already
			// added.
			if (ExportPhysicalFile)
			{
				writer.AddNewDefaultHeader(destinationPathHeaderName);
			}
			writer.AddNewDefaultHeader(versionHeaderName);
			writer.WriteHeaders(GetMetadataColumnList().GetEnumerator());
		}

		/// <summary>
		/// Writes the metadata row of the file or version being exported: its column values are
		/// read from the list item and from the property bag of that version.
		/// </summary>
		private void ExportMetadata(SPListItem item, Hashtable properties)
		{
			IMetadataFileWriter writer = GetMetadataFileWriter();
			if (null == writer || null == _metadataTable)
			{
				return;
			}
			ActionName = "Metadata Export";
			// The item and the property bag must be set before FetchMetadata reads them.
			_metadataTable.ListItemProperties = item;
			_metadataTable.FileProperties = properties;
			_metadataTable.FetchMetadata();
			writer.SetDefaultHeaderValue(sourceUrlHeaderName, Source);
			writer.SetDefaultHeaderValue(destinationPathHeaderName, DestinationFile);
			// Callers set _nFileVersionID just before calling here, so the row carries the version
			// being exported.
			writer.SetDefaultHeaderValue(versionHeaderName, _nFileVersionID.ToString());
			ExportMetadata(_metadataTable);
		}

		private void WriteFile(SPFile file)
		{
			// OpenBinary loads the whole content into memory before writing.
			WriteFile(file.OpenBinary(), file.TimeCreated, file.TimeLastModified, false);
		}

		/// <summary>
		/// A version keeps the created date of its file; its modified date is when the version
		/// was made.
		/// </summary>
		private void WriteFile(SPFileVersion fileVersion)
		{
			WriteFile(fileVersion.OpenBinary(), fileVersion.File.TimeCreated, fileVersion.Created, true);
		}

		/// <summary>
		/// Writes the bytes to DestinationFile. An existing file is replaced only when
		/// OverwriteExisting is set, else it is left and counted as ignored. With
		/// EnableSynchronize the file gets the source's created and modified dates (UTC), as
		/// SynchronizeCreatedDate and SynchronizeModifiedDate ask. The outcome is tracked.
		/// </summary>
		private void WriteFile(byte[] content, DateTime created, DateTime modified, bool isVersion)
		{
			string path = DestinationFile;
			_strDestination = path;
			// CreateFolder cleared the version and size that the file's tracked row reports.
			_nFileVersionID = nDestinationFileVersionID;
			_nFileSize = content.Length;
			try
			{
				// Existence is checked before writing, so an overwrite can be told apart from a
				// new file.
				bool exists = File.Exists(path);
				if (exists && !OverwriteExisting)
				{
					_nFilesIgnored++;
					// Skipped files get 1103, overwritten 1102 and new 1101, each with a matching
					// remark; a failure gets -1101.
					ActionResult = 1103;
					_strRemarks = "File already exists";
				}
				else
				{
					File.WriteAllBytes(path, content);
					if (EnableSynchronize && SynchronizeCreatedDate)
					{
						File.SetCreationTimeUtc(path, created);
					}
					if (EnableSynchronize && SynchronizeModifiedDate)
					{
						File.SetLastWriteTimeUtc(path, modified);
					}
					_nExportedSize += GetSizeFromBytesToKB(content.Length);
					if (isVersion)
					{
						_nFileVersionsExported++;
					}
					else
					{
						_nFilesExported++;
					}
					if (exists)
					{
						_nFilesOverwritten++;
						ActionResult = 1102;
						_strRemarks = "File overwritten";
					}
					else
					{
						ActionResult = 1101;
						_strRemarks = "File exported successfully";
					}
				}
			}
			catch (Exception exp)
			{
				ActionResult = -1101;
				_strRemarks = "Could not write the file.";
				errorLogWriter.WriteToLog("LibraryExportController", "WriteFile", string.Format("Could not write the file '{0}' - {1}", path, exp.Message));
			}
			// Tracking is enabled whatever the outcome, so the next TrackExportProcess reports
			// this file.
			CanTrackExportProcess = true;
		}

		private double GetSizeFromBytesToKB(int sizeInBytes)
		{
			double sizeInKB;

			if (sizeInBytes <= 0)
			{
				sizeInKB = 0;
			}
			else
			{
				if (sizeInBytes > 1024)
				{
					// Integer division runs before the conversion to double, so the fraction is
					// dropped: 3000 bytes gives 2.0, any size from 1 to 1024 gives 1, and zero or
					// negative gives 0.
					sizeInKB = sizeInBytes / 1024;
				}
				else
				{// rounds off to 1 KB
					sizeInKB = 1;
				}
			}

			return sizeInKB;
		}
	}
}
