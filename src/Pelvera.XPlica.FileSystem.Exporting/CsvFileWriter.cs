/*
 * Writes item metadata as a comma-separated text file through one StreamWriter, using the default
 * header and value lists inherited from the base writer. Open chooses to create, overwrite or
 * append the file and records the outcome on the tracker. WriteHeaders then writes the header row,
 * and each item is written as AddNewMetadata, one WriteMetadataValue per column, then
 * UpdateMetadata to flush. Each writing method only logs when the writer is null, and the writing
 * methods report failures through the tracker and the error log instead of throwing; Close drops
 * the writer so a later Open can start a new one.
 */
using System;
using System.IO;

using Microsoft.SharePoint;

using Pelvera.Application;
using Pelvera.Application.Logging;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	internal sealed partial class CsvFileWriter : MetadataFileWriter
	{
		/// <summary>
		/// Null until Open succeeds and again after Close; every other method checks it before
		/// writing.
		/// </summary>
		private StreamWriter metaStreamWriter;

		private string m_metadataCsvName;

		#region "Property Overrides"
		public override MetadataFileType FileType 
		{
			get { return MetadataFileType.CSV; }
		}

		public override string FileName
		{
			get { return m_metadataCsvName; }
		}
		#endregion

		public override void Open(string filePath, string fileName, FileMode fileMode, bool overwriteExisting)
		{
			string metadataCsvName;
			bool opened;

			opened = false;

			// The cleaned name gets a .CSV extension and is joined to the folder with a backslash;
			// for folder C:\Out and a name the cleaning leaves as Items, the path is
			// C:\Out\Items.CSV.
			metadataCsvName = string.Format("{0}\\{1}.CSV", filePath, Common.GetValidFileName(fileName));

			m_metadataCsvName = metadataCsvName;

			// The name above is recorded even when a writer already exists, but a second Open then
			// keeps writing to the file already open.
			if (null == metaStreamWriter)
			{
				try
				{
					if (fileMode == FileMode.CreateNew)
					{
						if (!File.Exists(metadataCsvName))
						{
							metaStreamWriter = File.CreateText(metadataCsvName);
							opened = true;

							tracker.MetadataRemarks = "Created";
						}
						else if (overwriteExisting)
						{
							FileStream fs;

							fs = null;

							// Opening with Truncate empties the existing file, so the appending
							// writer opened next starts at offset zero.
							fs = new FileStream(metadataCsvName, FileMode.Truncate, FileAccess.Write);
							fs.Close();
							fs = null;

							metaStreamWriter = File.AppendText(metadataCsvName);
							opened = true;

							tracker.MetadataRemarks = "File overwritten";
						}
						else
						{
							// Counts as opened, so no failure is tracked, but no writer is
							// created; later writes only log that the StreamWriter is null, and
							// CanWriteMetadata turns false.
							opened = true;

							SetCanWriteMetadata(false);

							tracker.MetadataRemarks = "File already exists";
						}
					}
					else
					{
						// Any mode other than CreateNew appends, and File.AppendText creates the
						// file if it does not exist.
						metaStreamWriter = File.AppendText(metadataCsvName);
						opened = true;
					}
				}
				catch (UnauthorizedAccessException unaEx)
				{
					opened = false;
					SetCanWriteMetadata(false);

					tracker.MetadataRemarks = "Access is denied";
					errorLogWriter.WriteToLog("CsvFileWriter", "Open", unaEx.Message);
				}
				catch (Exception ex)
				{
					string err;
					opened = false;
					SetCanWriteMetadata(false);

					tracker.MetadataRemarks = ex.Message;
					err = string.Format("File could not be opened\t'{0}' - {1}", metadataCsvName, ex.Message);
					errorLogWriter.WriteToLog("CsvFileWriter", "Open", err);
				}
				finally
				{
					// Failures are always tracked; successes are tracked except for a plain
					// append.
					if (!opened)
						tracker.TrackMetadata();
					else if(fileMode != FileMode.Append)
						tracker.TrackMetadata();

				}
			}
		}

		public override void Close()
		{
			if (null != metaStreamWriter)
			{
				metaStreamWriter.Close();
				metaStreamWriter = null;
			}
		}

		public override void WriteHeaders(System.Collections.IEnumerator headers)
		{
			object header;
			bool result;
			string valuestring, exvaluestring;
			string error;
			int i;

			result = false;
			header = null;

			if (null != metaStreamWriter)
			{
				try
				{
					// The first default header is written without a leading comma, and every later
					// value goes through WriteMetadataValue, which prefixes one, giving a row
					// shaped like first,second,third.
					if (null != defaultHeaders && defaultHeaders.Count > 0)
					{
						header = defaultHeaders[0];
						metaStreamWriter.Write(Text.DoubleQuotes(header));

						for (i = 1; i < defaultHeaders.Count; i++)
						{
							header = defaultHeaders[i];
							valuestring = (null != header) ? header.ToString() : "";
							WriteMetadataValue(valuestring, SPFieldType.Text);
						}
					}

					// Headers from the caller follow the default ones in the same row.
					while (headers.MoveNext())
					{
						header = headers.Current;
						exvaluestring = (null != header) ? header.ToString() : "";
						WriteMetadataValue(exvaluestring, SPFieldType.Text);
					}

					// Flushing here puts the header row on disk before any item rows are added.
					UpdateMetadata();
					result = true;
				}
				catch (Exception ex)
				{
					// header still holds the value being written when the failure happened, so the
					// log names it.
					valuestring = (null != header) ? header.ToString() : "{NULL}";
					error = string.Format("Could not write headers '{0}' - {1}", valuestring, ex.Message);

					tracker.MetadataRemarks = error;
					errorLogWriter.WriteToLog("CsvFileWriter", "WriteHeaders", error);
				}
				finally
				{
					if (!result)
						tracker.TrackMetadata();
				}
			}
			else
				errorLogWriter.WriteToLog("CsvFileWriter", "WriteHeaders", "StreamWriter is null");
		}

		/// <summary>
		/// Begins a new row and fills the default columns; without default values the row is
		/// begun with no fields.
		/// </summary>
		public override void AddNewMetadata()
		{
			int i;
			string value;
			object data;
			bool result;

			result = false;
			tracker.MetadataRemarks = "";

			if (null != metaStreamWriter)
			{
				try
				{
					// The line break comes before each row, so the header row needs none of its
					// own and the file ends without one.
					metaStreamWriter.WriteLine();
					if (null != defaultHeaders && defaultHeaders.Count > 0 && null != defaultProperties)
					{
						// Values are looked up by header name; a header with no value set gives
						// null from the Hashtable, which every column after the first writes as an
						// empty string.
						metaStreamWriter.Write(Text.DoubleQuotes(defaultProperties[defaultHeaders[0]]));
						for (i = 1; i < defaultHeaders.Count; i++)
						{
							data = defaultProperties[defaultHeaders[i]];
							value = (null != data) ? data.ToString() : "";
							WriteMetadataValue(value, SPFieldType.Text);
						}
					}

					result = true;
				}
				catch(NullReferenceException nre)
				{
					tracker.MetadataRemarks = nre.Message;
					errorLogWriter.WriteToLog("CsvFileWriter", "AddNewMetadata", nre.Message);
				}
				catch(Exception ex)
				{
					tracker.MetadataRemarks = ex.Message;
					errorLogWriter.WriteToLog("CsvFileWriter", "AddNewMetadata", ex.Message);
				}
				finally
				{
					if (!result)
						tracker.TrackMetadata();
				}
			}
			else
				errorLogWriter.WriteToLog("CsvFileWriter", "AddNewMetadata", "StreamWriter is null");
		}

		public override void WriteMetadataValue(object value, SPFieldType columnType)
		{
			bool result;
			string error;

			result = false;
			if (null != metaStreamWriter)
			{
				tracker.MetadataRemarks = "";
				try
				{
					// columnType is not used: every value is written as a comma followed by its
					// quoted form.
					metaStreamWriter.Write( string.Format(",{0}", Text.DoubleQuotes( value ) ) );
					result = true;
				}
				catch (Exception ex)
				{
					error = string.Format("{0} - {1}", Text.Quotes(value), ex.Message);
					tracker.MetadataRemarks = error;

					errorLogWriter.WriteToLog("CsvFileWriter", "WriteMetadataValue", error);
				}
				finally
				{
					if (!result)
						tracker.TrackMetadata();
				}
			}
			else
				errorLogWriter.WriteToLog("CsvFileWriter", "WriteMetadataValue", "StreamWriter is null");
		}

		public override void UpdateMetadata()
		{
			bool result;

			result = false;

			if (null != metaStreamWriter)
			{
				try
				{
					tracker.MetadataRemarks = "";
					metaStreamWriter.Flush();
					result = true;
				}
				catch (Exception ex)
				{
					// Unlike the other writing methods, a flush failure also overwrites the
					// tracker's action result.
					tracker.ActionResult = -551;
					tracker.MetadataRemarks = ex.Message;
					errorLogWriter.WriteToLog("CsvFileWriter", "UpdateMetadata", ex.Message);
				}
				finally
				{
					if (!result)
						tracker.TrackMetadata();
				}
			}
			else
				errorLogWriter.WriteToLog("CsvFileWriter", "UpdateMetadata", "StreamWriter is null");
		}
	}
}
