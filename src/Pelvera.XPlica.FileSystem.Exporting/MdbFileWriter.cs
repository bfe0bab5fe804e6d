/*
 * Writes exported metadata rows into a table named tblContent in an MDB database, through an ADO
 * connection and recordset kept in fields. Open creates or reuses the database file. With
 * CreateNew, WriteHeaders then creates tblContent and opens a recordset on it, while other modes
 * open the existing table directly. Each row is AddNewMetadata, then one WriteMetadataValue per
 * further column in header order, then UpdateMetadata. Failures set the tracker's remarks, go to
 * the error log and are reported with tracker.TrackMetadata; the serious ones also call
 * SetCanWriteMetadata(false), and Close releases the recordset and connection.
 */
using System;
using Microsoft.SharePoint;
using Pelvera.Application.Data;
using Pelvera.Application.Logging;
using System.IO;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	internal sealed class MdbFileWriter : MetadataFileWriter
	{
		private AdoConnection adoCnMetadataMdb;
		private AdoRecordset adoRsMetadataMdb;
		private string m_metadataMdbName;
		/// <summary>
		/// Column position for the next WriteMetadataValue in the current row; AddNewMetadata
		/// resets it to 0.
		/// </summary>
		private int m_nFieldIndex;

		public MdbFileWriter(IErrorLogWriter errorLogWriter, IMetadataTracker tracker) : base(errorLogWriter, tracker)
		{
		}

		public override MetadataFileType FileType
		{
			get { return MetadataFileType.MDB; }
		}

		public override string FileName
		{
			get { return m_metadataMdbName; }
		}

		public override void Open(string filePath, string fileName, FileMode fileMode, bool overwriteExisting)
		{
			bool success = false;
			// Example: filePath C:\Out and a name Lib that GetValidFileName leaves unchanged give
			// C:\Out\Lib.MDB.
			m_metadataMdbName = filePath + "\\" + Common.GetValidFileName(fileName) + ".MDB";

			if( fileMode == FileMode.CreateNew )
			{
				if( !File.Exists( m_metadataMdbName ) )
				{
					try
					{
						// Only the empty database is made here; tblContent comes later from
						// WriteHeaders, so no OpenTable call follows on this path.
						PersistanceProvider.CreateDatabase(m_metadataMdbName);
						success = true;
						tracker.MetadataRemarks = "Created";
					}
					catch( Exception e )
					{
						success = false;
						SetCanWriteMetadata(false);
						tracker.MetadataRemarks = e.Message;
						errorLogWriter.WriteToLog("MdbFileWriter", "Open", e.Message); 
					}
				}
				else
				{
					// The file is kept but tblContent is dropped so WriteHeaders can create it
					// again with the current columns; DropContentTable closes its connection,
					// hence the OpenDatabase call below.
					if( overwriteExisting )
						success = DropContentTable();
					else
					{
						SetCanWriteMetadata(false);
						tracker.MetadataRemarks = "File already exists";
						tracker.TrackMetadata();
						return;
					}
				}
				if( success == true )
					success = OpenDatabase();
			}
			else
			{
				// Other modes expect the file and tblContent to exist already and open the table
				// without writing headers.
				success = OpenDatabase();
				if( success == true )
					success = OpenTable();
			}
			// A successful Append stays silent; every CreateNew outcome and every failure is
			// reported once, with the remark set above.
			if( success == false || fileMode != FileMode.Append )
				tracker.TrackMetadata();
		}

		/// <summary>
		/// Creates tblContent with a column for each default header and then each given header
		/// (a MetadataColumn gives its field type, others are text), under unique names, and opens
		/// it for new rows.
		/// </summary>
		public override void WriteHeaders(System.Collections.IEnumerator headers)
		{
			bool success = false;
			try
			{
				tracker.MetadataRemarks = "";
				if( null == adoCnMetadataMdb || adoCnMetadataMdb.IsConnectionStateOpened == false )
					errorLogWriter.WriteToLog("MdbFileWriter", "WriteHeaders", "Connection is not open");
				else
				{
					System.Text.StringBuilder columns = new System.Text.StringBuilder();
					// Default headers come first, typed as Text and so created as MEMO;
					// AddNewMetadata relies on this order because it fills them from field index
					// 0.
					if( null != defaultHeaders )
						foreach( string header in defaultHeaders )
							columns.AppendFormat("[{0}] {1}, ", AddNewUniqueHeader(header), GetAdoFieldType(SPFieldType.Text));
					while( headers.MoveNext() )
					{
						SPFieldType columnType = headers.Current is MetadataColumn ? ((MetadataColumn) headers.Current).ColumnType : SPFieldType.Text;
						// Example: a DateTime MetadataColumn whose unique name comes back as
						// Modified adds "[Modified] DATETIME, "; any other header object is stored
						// under its string form as MEMO.
						columns.AppendFormat("[{0}] {1}, ", AddNewUniqueHeader(Convert.ToString(headers.Current)), GetAdoFieldType(columnType));
					}
					adoCnMetadataMdb.Execute(string.Format("CREATE TABLE tblContent ({0})", columns.ToString().TrimEnd(',', ' ')));
					success = OpenTable();
				}
			}
			catch( AdoConnectionException ce )
			{
				SetCanWriteMetadata(false);
				tracker.MetadataRemarks = ce.Message;
				errorLogWriter.WriteToLog("MdbFileWriter", "WriteHeaders", ce.Message);
			}
			finally
			{
				if( success == false )
					tracker.TrackMetadata();
			}
		}

		public override void Close()
		{
			// The recordset is closed before its connection, and nulling both makes a second Close
			// do nothing.
			if( null != adoRsMetadataMdb )
			{
				if( adoRsMetadataMdb.IsRecordsetStateOpened == true )
					adoRsMetadataMdb.Close();
				adoRsMetadataMdb = null;
			}
			if( null != adoCnMetadataMdb )
			{
				if( adoCnMetadataMdb.IsConnectionStateOpened == true )
					adoCnMetadataMdb.Close();
				adoCnMetadataMdb = null;
			}
		}

		public override void AddNewMetadata()
		{
			tracker.MetadataRemarks = "";
			// Without default headers no row is started at all.
			if( null == defaultHeaders || defaultHeaders.Count <= 0 )
				return;

			if( null == adoRsMetadataMdb )
				errorLogWriter.WriteToLog("MdbFileWriter", "AddNewMetadata", "Recordset reference is null pointer");
			else
			{
				if( adoRsMetadataMdb.IsRecordsetStateOpened == false )
					errorLogWriter.WriteToLog("MdbFileWriter", "AddNewMetadata", "Recordset not open");
				else
				{
					bool dataTracked = false;
					try
					{
						adoRsMetadataMdb.AddNew();
						// Resetting the index puts the default values in the first columns, in the
						// order WriteHeaders created them.
						m_nFieldIndex = 0;

						WriteMetadataValue(defaultProperties[defaultHeaders[0]].ToString(), SPFieldType.Text);
						for( int i = 1;  i < defaultHeaders.Count; i++)
							WriteMetadataValue(defaultProperties[defaultHeaders[i]].ToString(), SPFieldType.Text);

						dataTracked = true;
					}
					catch( AdoRecordsetException re )
					{
						tracker.ActionResult = -551;
						tracker.MetadataRemarks = re.Message;
						errorLogWriter.WriteToLog("MdbFileWriter", "AddNewMetadata", re.Message);
					}
					catch( Exception e )
					{
						tracker.ActionResult = -551;
						tracker.MetadataRemarks = e.Message;
						errorLogWriter.WriteToLog("MdbFileWriter", "AddNewMetadata", e.Message);
					}
					finally
					{
						// Only a failed row start is reported; on success the row stays open for
						// more values.
						if( dataTracked == false )
							tracker.TrackMetadata();
					}
				}
			}
		}

		public override void WriteMetadataValue(object value, Microsoft.SharePoint.SPFieldType columnType)
		{
			int fieldIndex = m_nFieldIndex; // used in catch blocks
			// The index advances before any check, so a value that is skipped or fails still uses
			// up its column and later values stay aligned with their headers.
			m_nFieldIndex += 1;
			bool dataTracked = false;
			try
			{
				tracker.MetadataRemarks = "";
				if( null == adoRsMetadataMdb )
					errorLogWriter.WriteToLog("MdbFileWriter", "WriteMetadataValue", "Recordset pointer is null");
				else
				{
					if( adoRsMetadataMdb.IsRecordsetStateOpened == false || adoRsMetadataMdb.IsRecordsetModeEditAdd == false )
						errorLogWriter.WriteToLog("MdbFileWriter", "WriteMetadataValue", "Recordset pointer is not open or is not in editAdd mode");
					else
					{
						if( null != value)
						{
							string val = value.ToString();
							// Null, empty or whitespace-only values leave the field unset; others
							// are stored as their string form.
							if( val.Trim().Length > 0 )
								adoRsMetadataMdb.Fields[fieldIndex] = val;
						}
						dataTracked = true;
					}
				}
			}
			catch( AdoFieldException ae )
			{
				// The captured index, not the already advanced m_nFieldIndex, picks the failing
				// column's name from uniqueHeaders.
				string columnName = (string) uniqueHeaders[fieldIndex];
				tracker.MetadataRemarks = string.Format("'{0}'-{1}", columnName, ae.Message);
				errorLogWriter.WriteToLog("MdbFileWriter", "WriteMetadataValue", string.Format("'{0}'-{1}", columnName, ae.Message));
			}
			catch( AdoRecordsetException re )
			{
				string columnName = (string) uniqueHeaders[fieldIndex];
				tracker.MetadataRemarks = string.Format("'{0}'-{1}", columnName, re.Message);
				errorLogWriter.WriteToLog("MdbFileWriter", "WriteMetadataValue", string.Format("'{0}'-{1}", columnName, re.Message));
			}
			catch( AdoConnectionException ce )
			{
				string columnName = (string) uniqueHeaders[fieldIndex];
				tracker.MetadataRemarks = string.Format("'{0}'-{1}", columnName, ce.Message);
				errorLogWriter.WriteToLog("MdbFileWriter", "WriteMetadataValue", string.Format("'{0}'-{1}", columnName, ce.Message));
			}
			catch( Exception e )
			{
				string columnName = (string) uniqueHeaders[fieldIndex];
				tracker.MetadataRemarks = string.Format("'{0}'-{1}", columnName, e.Message);
				errorLogWriter.WriteToLog("MdbFileWriter", "WriteMetadataValue", string.Format("'{0}'-{1}", columnName, e.Message));
			}
			finally
			{
				if( dataTracked == false )
					tracker.TrackMetadata();
			}
		}

		/// <summary>
		/// Saves the row started by AddNewMetadata; it must come after the value writes, while the
		/// recordset is still in add mode.
		/// </summary>
		public override void UpdateMetadata()
		{
			bool dataTracked = false;
			try
			{
				tracker.MetadataRemarks = "";
				if( null == adoRsMetadataMdb )
					errorLogWriter.WriteToLog("MdbFileWriter", "UpdateMetadata", "Recordset pointer is null");
				else
				{
					if( adoRsMetadataMdb.IsRecordsetStateOpened == false || adoRsMetadataMdb.IsRecordsetModeEditAdd == false )
						errorLogWriter.WriteToLog("MdbFileWriter", "UpdateMetadata", "Recordset pointer is not open or is not in editAdd mode");
					else
					{
						adoRsMetadataMdb.Update();
						dataTracked = true;
					}
				}		
			}
			catch( AdoRecordsetException re )
			{
				tracker.ActionResult = -551;
				tracker.MetadataRemarks = re.Message;
				errorLogWriter.WriteToLog("MdbFileWriter", "UpdateMetadata", re.Message);
			}
			catch( Exception e )
			{
				tracker.ActionResult = -551;
				tracker.MetadataRemarks = e.Message;
				errorLogWriter.WriteToLog("MdbFileWriter", "UpdateMetadata", e);
			}
			finally
			{
				if( dataTracked == false )
					tracker.TrackMetadata();
			}
		}

		private bool OpenDatabase()
		{
			bool success = false;
			// A new connection replaces the field on every call; DropContentTable closes its own
			// before Open calls this again.
			adoCnMetadataMdb = new AdoConnection(m_metadataMdbName);
			try
			{
				adoCnMetadataMdb.Open();
				success = true;
			}
			catch( AdoConnectionException ce )
			{
				SetCanWriteMetadata(false);
				tracker.MetadataRemarks = ce.Message;
				errorLogWriter.WriteToLog("MdbFileWriter", "OpenDatabase", ce.Message);
			}
			return success;
		}

		private bool OpenTable()
		{
			bool success = false;
			if( null != adoCnMetadataMdb && adoCnMetadataMdb.IsConnectionStateOpened == true )
			{
				try
				{
					adoRsMetadataMdb = new AdoRecordset( adoCnMetadataMdb );
					// Open can fail by returning false as well as by throwing, and both cases
					// disable writing.
					success = adoRsMetadataMdb.Open("SELECT * FROM tblContent");
					if( success == false )
					{
						SetCanWriteMetadata(false);
						tracker.MetadataRemarks = "Recordset could not be opened";
						errorLogWriter.WriteToLog("MdbFileWriter", "OpenTable", "Recordset could not be opened");
					}
				}
				catch(AdoRecordsetException re)
				{
					SetCanWriteMetadata(false);
					tracker.MetadataRemarks = re.Message;
					errorLogWriter.WriteToLog("MdbFileWriter", "OpenTable", re.Message);
				}
			}
			return success;
		}

		private bool DropContentTable()
		{
			bool success = false;
			OpenDatabase();
			if(null != adoCnMetadataMdb && adoCnMetadataMdb.IsConnectionStateOpened == true)
			{
				try
				{
					if(adoCnMetadataMdb.IsTableExists("tblContent"))
						adoCnMetadataMdb.Execute("DROP TABLE tblContent");
					success = true;
					tracker.MetadataRemarks = "File overwritten";
				}
				catch(AdoConnectionException ce)
				{
					SetCanWriteMetadata(false);
					// The tracker gets a fixed remark, while the log keeps the actual error
					// message.
					tracker.MetadataRemarks = "Access is denied";
					errorLogWriter.WriteToLog("MdbFileWriter", "TruncateTable", ce.Message);
				}
			}
			// The connection is closed in every case, so Open must reopen the database afterwards.
			Close();
			return success;
		}
		
		private string GetAdoFieldType(SPFieldType columnType)
		{
			switch ( columnType )
			{
				case SPFieldType.Integer:
					return "INTEGER";
				case SPFieldType.DateTime:
					return "DATETIME";
				case SPFieldType.Boolean:
					return "YESNO";
				case SPFieldType.Number:
					return "NUMBER";
				case SPFieldType.Currency:
					// Currency is kept as text of up to 255 characters; unlisted types, Text among
					// them, become MEMO.
					return "TEXT(255)";
			}
			return "MEMO";
		}
	}
}
