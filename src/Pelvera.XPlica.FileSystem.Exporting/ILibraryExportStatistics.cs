namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// This interface provides the library export statistics enumeration methods
	/// </summary>
	public interface ILibraryExportStatistics
	{
		/// <summary>
		/// Total file size in KB
		/// </summary>
		double TotalSize { get;}
	
		/// <summary>
		/// Exported file size in KB
		/// </summary>
		double ExportedSize { get;}

		/// <summary>
		/// Total file(s) found
		/// </summary>
		int TotalFiles { get;}

		/// <summary>
		/// Total file(s) actually exported
		/// </summary>
		int FilesExported { get;}

		/// <summary>
		/// Total file version(s) found
		/// </summary>
		int TotalFileVersions { get;}			
		
		/// <summary>
		/// Total file version(s) actually exported
		/// </summary>
		int FileVersionsExported { get;}

		/// <summary>
		/// Total folders(s) found
		/// </summary>
		int TotalFolders { get;}

		/// <summary>
		/// Total folder(s) created
		/// </summary>
		int FoldersCreated { get;}

		/// <summary>
		/// File(s) ignored by restricting condition(s) given
		/// </summary>
		int FilesIgnored { get;}

		/// <summary>
		/// File(s) overwritten if same file(s) already exists in the destination
		/// </summary>
		int FilesOverwritten { get;}
	}
}
