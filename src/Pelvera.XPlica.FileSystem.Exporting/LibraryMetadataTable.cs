using System;
using System.Xml.Serialization;
using System.Collections;
using System.Resources;
using Microsoft.SharePoint;
using Pelvera.Application.Data;
using Pelvera.Application.Logging;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Describes one library column and the property name under which its value is looked up.
	/// </summary>
	public struct LibraryMetadataColumn
	{
		public bool DoesVersionAffect;
		public bool IsCustomColumn;
		public SPFieldType ColumnType;
		public string PropertyName;
		public object ColumnValue;

		public LibraryMetadataColumn(bool doesVersionAffect, bool isCustomColumn, SPFieldType columnType, string propertyName, string columnValue)
		{
			DoesVersionAffect = doesVersionAffect;
			IsCustomColumn = isCustomColumn;
			ColumnType = columnType;
			PropertyName = propertyName;
			// The five-argument overload stores its last argument as ColumnValue. No column name
			// is kept.
			ColumnValue = columnValue;
		}

		public LibraryMetadataColumn(bool doesVersionAffect, bool isCustomColumn, SPFieldType columnType, string propertyName)
		{
			DoesVersionAffect = doesVersionAffect;
			IsCustomColumn = isCustomColumn;
			ColumnType = columnType;
			PropertyName = propertyName;
			ColumnValue = null;
		}

		/// <summary>
		/// A null ColumnValue gives an empty string, so callers that use ToString never receive
		/// null.
		/// </summary>
		public override string ToString()
		{
			if( null != ColumnValue )
				return ColumnValue.ToString();
			return "";
		}
	}

	/// <summary>
	/// Maps library columns to stored property names for one web. The tracker is null when the
	/// two-argument constructor is used.
	/// </summary>
	public class LibraryMetadataTable : Hashtable, IDisposable
	{
		private IEnumerator metadataColumnEnumerator;
		private Hashtable fileProperties;
		private SPListItem listItemProperties;
		private IErrorLogWriter errorLogWriter;
		private IMetadataTracker tracker;
		private SPWeb sourceWeb;
		private string _strRemarks;
		private bool _turnOffUTCConversion;

		public LibraryMetadataTable(SPWeb sourceWeb, IErrorLogWriter errorLogWriter, IMetadataTracker tracker)
		{
			this.sourceWeb = sourceWeb;
			this.errorLogWriter = errorLogWriter;
			this.tracker = tracker;
			_turnOffUTCConversion = false;
		}

		public LibraryMetadataTable(SPWeb sourceWeb, IErrorLogWriter errorLogWriter)
		{
			this.sourceWeb = sourceWeb;
			this.errorLogWriter = errorLogWriter;
			this.tracker = null;
			_turnOffUTCConversion = false;
		}
		public IEnumerator MetadataColumnListEnumerator
		{
			get { return metadataColumnEnumerator; }
			set { metadataColumnEnumerator = value; }
		}

		public SPWeb Web
		{
			get { return sourceWeb; }
			set { sourceWeb = value; }
		}

		public Hashtable FileProperties
		{
			get { return fileProperties; }
			set { fileProperties = value; }
		}

		public SPListItem ListItemProperties
		{
			get { return listItemProperties; }
			set { listItemProperties = value; }
		}

		protected internal string Remarks
		{
			get { return _strRemarks;}
		}

		protected internal bool TurnOffUTCConversion
		{
			get { return _turnOffUTCConversion; }
			set { _turnOffUTCConversion = value; }
		}

		/// <summary>
		/// Makes one entry per column of MetadataColumnListEnumerator, keyed by its internal name,
		/// naming the property its value is read from.
		/// </summary>
		public void CreateMetadataTable()
		{
			Clear();
			if (null == metadataColumnEnumerator)
				return;
			while (metadataColumnEnumerator.MoveNext())
			{
				MetadataColumn column = (MetadataColumn) metadataColumnEnumerator.Current;
				this[column.InternalName] = GetLibraryMetadataColumn(column);
			}
		}

		/// <summary>
		/// Reads each column's value into its ColumnValue: a content column from FileProperties
		/// under its property name, so that a version gives its own value; any other column, or
		/// one FileProperties lacks, from the list item. Dates are UTC, or the web's local time
		/// with TurnOffUTCConversion. A value that cannot be read is left null and reported to the
		/// tracker as MetadataFetchError.
		/// </summary>
		public void FetchMetadata()
		{
			foreach (string key in new ArrayList(Keys))
			{
				LibraryMetadataColumn column = (LibraryMetadataColumn) this[key];
				column.ColumnValue = null;
				try
				{
					if (column.DoesVersionAffect && null != fileProperties && fileProperties.ContainsKey(column.PropertyName))
						column.ColumnValue = fileProperties[column.PropertyName];
					else if (null != listItemProperties)
						column.ColumnValue = listItemProperties[key];
					if (column.ColumnValue is DateTime && _turnOffUTCConversion && null != sourceWeb)
						column.ColumnValue = sourceWeb.RegionalSettings.TimeZone.UTCToLocalTime((DateTime) column.ColumnValue);
				}
				catch (Exception e)
				{
					_strRemarks = e.Message;
					errorLogWriter.WriteToLog("LibraryMetadataTable", "FetchMetadata", string.Format("'{0}' - {1}", key, e.Message));
					if (null != tracker)
					{
						tracker.ActionResult = (int) MetadataColumnResultCode.MetadataFetchError;
						tracker.ColumnName = key;
						tracker.MetadataRemarks = e.Message;
						tracker.TrackMetadata();
					}
				}
				this[key] = column;
			}
		}

		/// <summary>
		/// Empties the table and lets go of the web, the item and the property bag.
		/// </summary>
		public void Dispose()
		{
			Clear();
			metadataColumnEnumerator = null;
			fileProperties = null;
			listItemProperties = null;
			sourceWeb = null;
		}

		/// <summary>
		/// Resets Remarks on every call. Non-custom columns that match a known name map to a vti_
		/// property. Custom columns always have their first field set to true.
		/// </summary>
		private LibraryMetadataColumn GetLibraryMetadataColumn(MetadataColumn metadataColumn)
		{
			_strRemarks = "";
			bool isContentColumn;
			string columnName = metadataColumn.InternalName;
			string propertyName;

			if( metadataColumn.IsCustomColumn == false )
			{
				isContentColumn = true;
				// Columns listed under this category are taken as the column headers in the SPListItemCollection. 
				// They are not actually column names. This is done so that we can use content to validate the received metadata.
				if( columnName.Equals( "Modified" ) )
					propertyName = "vti_timelastmodified";
				else if( columnName.Equals( "Editor" ) )
					propertyName = "vti_modifiedby";
				else if( columnName.Equals( "CheckedOutTitle" ) || columnName.Equals( "LinkCheckedOutTitle" ) )
					propertyName = "vti_sourcecontrolcheckedoutby";
				else if( columnName.Equals( "FileSizeDisplay" ) )
					propertyName = "vti_filesize";
				else if( columnName.Equals( Constants.SPBuiltInFields.CheckInComment ) )
					propertyName = "vti_sourcecontrolcheckincomment";
				else
				{
					// Columns with no known mapping fall back to their own internal name and are
					// not marked as content columns.
					isContentColumn = false;
					propertyName = columnName;
				}
			}
			else
			{
				isContentColumn = true;
				if( columnName.Equals( "Title" ) )
					propertyName = "vti_title";
				else if( columnName.Equals( "Description" ) )
					propertyName = "SPDescription";
				else
					propertyName = columnName;
			}
			// The first argument is isContentColumn, although the parameter it fills is named
			// doesVersionAffect.
			return new LibraryMetadataColumn(isContentColumn, metadataColumn.IsCustomColumn, 
				metadataColumn.ColumnType, propertyName);
		}
	}
}
