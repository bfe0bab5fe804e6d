namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Export folder structure type in the file system
	/// </summary>
	public enum FolderStructureType
	{
		/// <summary>
		/// Retains root source folder name and the subsequent folder(s), if any
		/// </summary>
		Exact = 1,
		/// <summary>
		/// No folder structure. All specified items will be exported to specified destination
		/// </summary>
		Flat = 2
	}
}
