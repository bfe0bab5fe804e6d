namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// This interface provides the library export status
	/// </summary>
	public interface ILibraryExportStatus : IExportStatus, ILibraryExportStatistics
	{
		/// <summary>
		/// Source url retreived from the list
		/// </summary>
		string Source{get;}

		/// <summary>
		/// Destination where the specified item(s) has been stored
		/// </summary>
		string Destination{get;}

		/// <summary>
		/// File size in KB
		/// </summary>
		int Size{get;}

		/// <summary>
		/// File version number of specified file
		/// </summary>
		int VersionID{get;}
		
		/// <summary>
		/// Metadata remarks matched against current list item
		/// </summary>
		string Metadata{get;}
	}
}
