/*
 * Creates the ContentSheet table of an export workbook and opens it for adding rows. WriteHeaders
 * builds one CREATE TABLE statement from the default headers and then the given ones, runs it on
 * adoCnMetadataXls, and only then calls OpenSheet, which needs that table to exist and sets
 * adoRsMetadataXls. A connection or recordset error turns metadata writing off and puts its
 * message in the tracker's remarks. Whenever the sheet does not end up open, WriteHeaders calls
 * tracker.TrackMetadata.
 */
using System;
using Microsoft.SharePoint;
using Pelvera.Application.Data;
using Pelvera.Application.Logging;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	internal sealed partial class XlsFileWriter
	{
		public XlsFileWriter(IErrorLogWriter errorLogWriter, IMetadataTracker tracker) : base(errorLogWriter, tracker)
		{
		}

		/// <summary>
		/// Creates ContentSheet with a column for each default header and then each given header
		/// (a MetadataColumn gives its field type, others are text), under unique names, and opens
		/// it for new rows.
		/// </summary>
		public override void WriteHeaders(System.Collections.IEnumerator headers)
		{
			bool success = false;
			try
			{
				// Cleared first, so that a remark left from an earlier call does not survive a run
				// that succeeds.
				tracker.MetadataRemarks = "";
				if( null == adoCnMetadataXls || adoCnMetadataXls.IsConnectionStateOpened == false )
					errorLogWriter.WriteToLog("XlsFileWriter", "WriteHeaders", "Connection is not open");
				else
				{
					System.Text.StringBuilder columns = new System.Text.StringBuilder();
					if( null != defaultHeaders )
						foreach( string header in defaultHeaders )
							columns.AppendFormat("[{0}] {1}, ", AddNewUniqueHeader(header), GetAdoFieldType(SPFieldType.Text));
					while( headers.MoveNext() )
					{
						SPFieldType columnType = headers.Current is MetadataColumn ? ((MetadataColumn) headers.Current).ColumnType : SPFieldType.Text;
						columns.AppendFormat("[{0}] {1}, ", AddNewUniqueHeader(Convert.ToString(headers.Current)), GetAdoFieldType(columnType));
					}
					// Each column is appended with a trailing ", ", which TrimEnd strips from the
					// end only, so "[Name] x, [Size] y, " becomes "[Name] x, [Size] y".
					adoCnMetadataXls.Execute(string.Format("CREATE TABLE ContentSheet ({0})", columns.ToString().TrimEnd(',', ' ')));
					success = OpenSheet();
				}
			}
			catch( AdoConnectionException ce )
			{
				SetCanWriteMetadata(false);
				tracker.MetadataRemarks = ce.Message;
				errorLogWriter.WriteToLog("XlsFileWriter", "WriteHeaders", ce.Message);
			}
			finally
			{
				if( success == false )
					tracker.TrackMetadata();
			}
		}

		private bool OpenSheet()
		{
			bool success = false;
			if( null != adoCnMetadataXls && adoCnMetadataXls.IsConnectionStateOpened == true )
			{
				try
				{
					adoRsMetadataXls = new AdoRecordset( adoCnMetadataXls );
					success = adoRsMetadataXls.Open("SELECT * FROM ContentSheet");
				}
				catch( AdoRecordsetException re )
				{
					SetCanWriteMetadata(false);
					tracker.MetadataRemarks = re.Message;
					errorLogWriter.WriteToLog("XlsFileWriter", "OpenSheet", re.Message);
				}
			}
			return success;
		}
	}
}
