namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// This interface provides the metadata export status
	/// </summary>
	public interface IMetadataExportStatus : IExportStatus
	{
		/// <summary>
		/// Source url retreived from the list
		/// </summary>
		string Source{get;}

		/// <summary>
		/// Metadata column name
		/// </summary>
		string ColumnName{get;}
		
		/// <summary>
		/// Metadata remarks matched against current list item
		/// </summary>
		string MetadataRemarks{get;}
	}
}
