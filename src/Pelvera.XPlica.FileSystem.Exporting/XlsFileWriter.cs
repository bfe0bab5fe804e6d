/*
 * Writes exported metadata rows into an Excel workbook reached as an ADO data source, holding the
 * connection and recordset in fields. Open starts a new workbook or reuses an existing one, first
 * dropping its ContentSheet table when overwriting is allowed. Each row is AddNewMetadata, then
 * one WriteMetadataValue per further column in header order, then UpdateMetadata, with
 * m_nFieldIndex naming the next column. Failures set the tracker's remarks, go to the error log
 * and are reported with tracker.TrackMetadata; the serious ones also call
 * SetCanWriteMetadata(false).
 */
using System;
using Microsoft.SharePoint;
using Pelvera.Application.Data;
using Pelvera.Application.Logging;
using System.IO;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	internal sealed partial class XlsFileWriter : MetadataFileWriter
	{
		private AdoConnection adoCnMetadataXls;
		private AdoRecordset adoRsMetadataXls;
		private string m_metadataXlsName;
		/// <summary>
		/// Column position for the next WriteMetadataValue in the current row; AddNewMetadata
		/// resets it to 0.
		/// </summary>
		private int m_nFieldIndex;

		public override MetadataFileType FileType
		{
			get { return MetadataFileType.XLS; }
		}

		public override string FileName
		{
			get { return m_metadataXlsName; }
		}

		public override void Open(string filePath, string fileName, FileMode fileMode, bool overwriteExisting)
		{
			bool success;
			m_metadataXlsName = filePath + "\\" + Common.GetValidFileName(fileName) + ".Xls";

			if( fileMode == FileMode.CreateNew )
			{
				if( !File.Exists( m_metadataXlsName ) )
				{
					// No separate create step runs for a missing file: only OpenBook's connection
					// is opened, and the remark Created is set just when that succeeds.
					success = OpenBook();
					if( success == true )
						tracker.MetadataRemarks = "Created";
				}
				else			
				{
					// Overwriting drops the ContentSheet table; DropContentSheet also closes its
					// connection, so the book is opened again below.
					if( overwriteExisting )
						success = DropContentSheet();
					else
					{
						SetCanWriteMetadata(false);
						tracker.MetadataRemarks = "File already exists";
						tracker.TrackMetadata();
						return;
					}
					if( success == true )
						success = OpenBook();
				}
			}
			else
			{
				success = OpenBook();
				if( success == true )
					success = OpenSheet();
			}
			// A successful Append stays silent; every CreateNew outcome and every failure is
			// reported once.
			if( success == false || fileMode != FileMode.Append )
				tracker.TrackMetadata();
		}

		public override void Close()
		{
			// The recordset is closed before its connection, and nulling both makes a second Close
			// do nothing.
			if( null != adoRsMetadataXls )
			{
				if( adoRsMetadataXls.IsRecordsetStateOpened == true )
					adoRsMetadataXls.Close();
				adoRsMetadataXls = null;
			}
			if( null != adoCnMetadataXls )
			{
				if( adoCnMetadataXls.IsConnectionStateOpened == true )
					adoCnMetadataXls.Close();
				adoCnMetadataXls = null;
			}
		}

		public override void AddNewMetadata()
		{
			tracker.MetadataRemarks = "";
			// Without default headers no row is started.
			if( null == defaultHeaders || defaultHeaders.Count <= 0 )
				return;

			if( null == adoRsMetadataXls )
				errorLogWriter.WriteToLog("XlsFileWriter", "AddNewMetadata", "Recordset reference is null pointer");
			else
			{
				if( adoRsMetadataXls.IsRecordsetStateOpened == false )
					errorLogWriter.WriteToLog("XlsFileWriter", "AddNewMetadata", "Recordset not open");
				else
				{
					bool dataTracked = false;
					try
					{
						adoRsMetadataXls.AddNew();
						// Default values fill the first columns, counted from index 0, in header
						// order.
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
						errorLogWriter.WriteToLog("XlsFileWriter", "AddNewMetadata", re.Message);
					}
					catch( Exception e )
					{
						tracker.ActionResult = -551;
						tracker.MetadataRemarks = e.Message;
						errorLogWriter.WriteToLog("XlsFileWriter", "AddNewMetadata", e.Message);
					}
					finally
					{
						if( dataTracked == false )
							tracker.TrackMetadata();
					}
				}
			}
		}
	
		public override void WriteMetadataValue(object value, Microsoft.SharePoint.SPFieldType columnType)
		{
			int fieldIndex = m_nFieldIndex; // used in catch blocks
			// Advancing before any check keeps later values aligned with their columns even when
			// this one is skipped or fails.
			m_nFieldIndex += 1;
			bool dataTracked = false;
			try
			{
				tracker.MetadataRemarks = "";
				if( null == adoRsMetadataXls )
					errorLogWriter.WriteToLog("XlsFileWriter", "WriteMetadataValue", "Recordset pointer is null");
				else
				{
					if( adoRsMetadataXls.IsRecordsetStateOpened == false || adoRsMetadataXls.IsRecordsetModeEditAdd == false )
						errorLogWriter.WriteToLog("XlsFileWriter", "WriteMetadataValue", "Recordset pointer is not open or is not in editAdd mode");
					else
					{
						if( null != value)
						{
							string val = value.ToString();
							// Null, empty or whitespace-only values leave the cell unset; others
							// are stored as their string form.
							if( val.Trim().Length > 0 )
								adoRsMetadataXls.Fields[fieldIndex] = val;
						}
						dataTracked = true;
					}
				}
			}
			catch( AdoFieldException ae )
			{
				// The captured index, not the already advanced m_nFieldIndex, names the failing
				// column from uniqueHeaders.
				string columnName = (string) uniqueHeaders[fieldIndex];
				tracker.MetadataRemarks = string.Format("'{0}'-{1}", columnName, ae.Message);
				errorLogWriter.WriteToLog("XlsFileWriter", "WriteMetadataValue", string.Format("'{0}'-{1}", columnName, ae.Message));
			}
			catch( AdoRecordsetException re )
			{
				string columnName = (string) uniqueHeaders[fieldIndex];
				tracker.MetadataRemarks = string.Format("'{0}'-{1}", columnName, re.Message);
				errorLogWriter.WriteToLog("XlsFileWriter", "WriteMetadataValue", string.Format("'{0}'-{1}", columnName, re.Message));
			}
			catch( AdoConnectionException ce )
			{
				string columnName = (string) uniqueHeaders[fieldIndex];
				tracker.MetadataRemarks = string.Format("'{0}'-{1}", columnName, ce.Message);
				errorLogWriter.WriteToLog("XlsFileWriter", "WriteMetadataValue", string.Format("'{0}'-{1}", columnName, ce.Message));
			}
			catch( Exception e )
			{
				string columnName = (string) uniqueHeaders[fieldIndex];
				tracker.MetadataRemarks = string.Format("'{0}'-{1}", columnName, e.Message);
				errorLogWriter.WriteToLog("XlsFileWriter", "WriteMetadataValue", string.Format("'{0}'-{1}", columnName, e.Message));
			}
			finally
			{
				if( dataTracked == false )
					tracker.TrackMetadata();
			}
		}

		/// <summary>
		/// Saves the row started by AddNewMetadata; call it after the value writes, while the
		/// recordset is still in add mode.
		/// </summary>
		public override void UpdateMetadata()
		{
			bool dataTracked = false;
			try
			{
				tracker.MetadataRemarks = "";
				if( null == adoRsMetadataXls )
					errorLogWriter.WriteToLog("XlsFileWriter", "UpdateMetadata", "Recordset pointer is null");
				else
				{
					if( adoRsMetadataXls.IsRecordsetStateOpened == false || adoRsMetadataXls.IsRecordsetModeEditAdd == false )
						errorLogWriter.WriteToLog("XlsFileWriter", "UpdateMetadata", "Recordset pointer is not open or is not in editAdd mode");
					else
					{
						adoRsMetadataXls.Update();
						dataTracked = true;
					}
				}		
			}
			catch( AdoRecordsetException re )
			{
				tracker.ActionResult = -551;
				tracker.MetadataRemarks = re.Message;
				errorLogWriter.WriteToLog("XlsFileWriter", "UpdateMetadata", re.Message);
			}
			catch( Exception e )
			{
				tracker.ActionResult = -551;
				tracker.MetadataRemarks = e.Message;
				errorLogWriter.WriteToLog("XlsFileWriter", "UpdateMetadata", e);
			}
			finally
			{
				if( dataTracked == false )
					tracker.TrackMetadata();
			}
		}

		private bool OpenBook()
		{
			bool success = false;
			try
			{				
					adoCnMetadataXls = new AdoConnection(m_metadataXlsName);
					// The Excel 8.0 extended property selects the Excel workbook format for the
					// connection.
					adoCnMetadataXls.ExtendedProperties = "Excel 8.0";
					adoCnMetadataXls.Open();
					success = true;
			}
			catch( AdoConnectionException ce )
			{
				SetCanWriteMetadata(false);
				tracker.MetadataRemarks = ce.Message;
				errorLogWriter.WriteToLog("XlsFileWriter", "OpenBook", ce.Message);
			}
			return success;
		}

		private bool DropContentSheet()
		{
			bool success = false;
			// The result of OpenBook is not checked here; the connection state test below covers a
			// failed open.
			OpenBook();
			if( null != adoCnMetadataXls && adoCnMetadataXls.IsConnectionStateOpened == true )
			{
				try
				{
					if(adoCnMetadataXls.IsTableExists("ContentSheet"))
						adoCnMetadataXls.Execute("DROP TABLE ContentSheet");
					// A missing sheet still counts as success, since there is nothing to drop.
					success = true;
					tracker.MetadataRemarks = "File overwritten";
				}
				catch(AdoConnectionException ce)
				{
					SetCanWriteMetadata(false);
					// The tracker gets a fixed remark, while the log keeps the real message.
					tracker.MetadataRemarks = "Access is denied";
					errorLogWriter.WriteToLog("XlsFileWriter", "TruncateSheet", ce.Message);
				}
			}
			// The connection is closed in every case, so Open must reopen the book.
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
				// Currency becomes text of up to 255 characters; unlisted types, Text among them,
				// become MEMO.
				case SPFieldType.Currency:
					return "TEXT(255)";
			}
			return "MEMO";
		}
	}
}
