using System.Collections;
using System.IO;
using Microsoft.SharePoint;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Metadata file writer interface
	/// </summary>
	public interface IMetadataFileWriter
	{
		/// <summary>
		/// Metadata file type
		/// </summary>
		MetadataFileType FileType
		{
			get;
		}
		
		/// <summary>
		/// Metadata file name
		/// </summary>
		string FileName
		{
			get;
		}
		
		/// <summary>
		/// Enabled/disabled the metadata exporter in the current metadata file type. Outlook CSV - disabled.
		/// </summary>
		bool CanWriteMetadata
		{            
            // False means the format accepts no metadata rows, as stated above for Outlook CSV.
            get;
		}

        /// <summary>
        /// Opens the given file with specified file mode and remarks whether that file need to overwite or put a new file name
        /// </summary>
        /// <param name="filePath">File Path</param>
        /// <param name="fileName">File Name</param>
        /// <param name="fileMode">File open mode</param>
        /// <param name="overwriteExisting">Flag indicating whether to overwrite the existing file or not</param>
		void Open(string filePath, string fileName, FileMode fileMode, bool overwriteExisting);		
		
		/// <summary>
		/// Closes currently opened file
		/// </summary>
		void Close();

        /// <summary>
        /// Adds given header, if it is not added already
        /// </summary>
        /// <param name="header">Given header</param>
		void AddNewDefaultHeader(string header);
		
		/// <summary>
		/// Removes given header, if it is added already
		/// </summary>
		/// <param name="header">Given header</param>
		void RemoveDefaultHeader(string header);
		
		/// <summary>
		/// Changes the value of the given header, if it is available already
		/// </summary>
		/// <param name="header">Given header</param>
        /// <param name="value">Given value</param>
		void SetDefaultHeaderValue(string header, string value);		

		/// <summary>
		/// Write specified headers
		/// </summary>
		/// <param name="headers">Collection of headers</param>
		void WriteHeaders(IEnumerator headers);		
		
		/// <summary>
		/// Adds a new row metadata, to start with
		/// </summary>
		void AddNewMetadata();		
		
		/// <summary>
		/// Writes specified metadata
		/// </summary>
		/// <param name="value">Metadata value</param>
        /// <param name="columnType">Metadata field type</param>
		void WriteMetadataValue(object value, SPFieldType columnType);		
		
		/// <summary>
		/// Updates metadata written, to the specified metadata file
		/// </summary>
		void UpdateMetadata();
	}
}
