namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Metadata file type
	/// </summary>
	public enum MetadataFileType
	{		
		/// <summary>
		/// Comma seperated file (.csv)
		/// </summary>
		CSV = 1,
		/// <summary>
		/// MS Access File (.mdb)
		/// </summary>
		MDB = 2,
		/// <summary>
		/// MS Excel File (.xls)
		/// </summary>
		XLS = 3
	}
}
