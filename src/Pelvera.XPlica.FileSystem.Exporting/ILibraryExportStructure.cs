namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// This interface provides the library export structure
	/// </summary>
	public interface ILibraryExportStructure : IExportStructure
	{
		/// <summary>
		/// Export folder structure
		/// </summary>
		FolderStructureType FolderStructure{get; set;}
	}
}
