using System.Collections;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// This interface provides the metadata exporter
	/// </summary>
	public interface IMetadataExporter
	{
		/// <summary>
		/// Export to the specified metadata file
		/// </summary>
		bool CreateMetadataFile
		{            
            // When true, ExportProcess builds headers and a metadata table per list and writes one
            // row per exported file or version.
            get;
			set;
		}		
		
		/// <summary>
		/// Export to specified metadata file type
		/// </summary>
		MetadataFileType MetadataFileFormat
		{
			get;
			set;
		}
		
		/// <summary>
		/// Specifies metadata columns to be exported
		/// </summary>
		MetadataColumnType MetadataColumns
		{
			// The values are distinct flags: 1, 2 and 4.
			get;
			set;
		}
		
		/// <summary>
		/// Specifies the selected internal name(s) of the metadata columns
		/// </summary>
		string[] SelectedInternalNames
		{
			get;
			set;
		}

		/// <summary>
		/// Writes column values from specified hashtable
		/// </summary>
		/// <param name="properties">Collection of field properties of the item</param>
		void ExportMetadata(Hashtable properties);
	}
}
