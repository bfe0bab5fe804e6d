using System;
using System.Collections;
using System.IO;
using Microsoft.SharePoint;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	public abstract partial class ExportController
	{
		/// <summary>
		/// Opens the web that holds SourceUrl, then the file or folder at that URL and the library
		/// holding it (SourceList). HasListChanged is raised when the library differs from the one
		/// of the previous connection, so its metadata file is started anew.
		/// </summary>
		/// <returns>False when the web holds no file or folder of a library at SourceUrl.</returns>
		/// <exception cref="ConnectionFailedException">No web could be opened for SourceUrl.</exception>
		public bool OpenSourceConnection()
		{
			SPWeb web;
			try
			{
				web = new SPSite(SourceUrl).OpenWeb();
			}
			catch (Exception e)
			{
				_strRemarks = e.Message;
				errorLogWriter.WriteToLog("ExportController", "OpenSourceConnection", string.Format("'{0}' - {1}", SourceUrl, e.Message));
				throw new ConnectionFailedException(e.Message);
			}

			sourceWeb = web;
			sourceList = GetList();
			if (null == sourceList)
			{
				sourceWeb = null;
				web.Close();
				web.Dispose();
				_strRemarks = string.Format("No file or folder of a library is found at '{0}'", SourceUrl);
				return false;
			}

			if (!string.Equals(currentListUrl, AbsoluteListUrl, StringComparison.OrdinalIgnoreCase))
			{
				currentListUrl = AbsoluteListUrl;
				HasListChanged = true;
			}
			_isConnectionOpened = true;
			return true;
		}

		/// <summary>
		/// Closes the metadata file, so that what the pass wrote is on disk, and opens it again to
		/// append: a later pass over the same list goes on with the same writer.
		/// </summary>
		private void FlushMetadataFile()
		{
			if (null != metadataFileWriter && CreateMetadataFile)
			{
				metadataFileWriter.Close();
				metadataFileWriter.Open(ExportPath, sourceList.Title, FileMode.Append, OverwriteExisting);
			}
		}

		/// <summary>
		/// Writes one row to the metadata file: the default header values set before, then the
		/// value of each column of the column list, looked up by internal name in properties (a
		/// LibraryMetadataColumn gives its ColumnValue); a column missing there is left empty.
		/// </summary>
		public virtual void ExportMetadata(Hashtable properties)
		{
			if (null == metadataFileWriter || null == metadataColumnList || !CreateMetadataFile)
			{
				return;
			}
			try
			{
				metadataFileWriter.AddNewMetadata();
				foreach (MetadataColumn column in metadataColumnList)
				{
					object value = null != properties ? properties[column.InternalName] : null;
					if (value is LibraryMetadataColumn)
					{
						value = ((LibraryMetadataColumn)value).ColumnValue;
					}
					metadataFileWriter.WriteMetadataValue(value, column.ColumnType);
				}
				metadataFileWriter.UpdateMetadata();
			}
			catch (Exception e)
			{
				errorLogWriter.WriteToLog("ExportController", "ExportMetadata", e);
			}
		}
	}
}
