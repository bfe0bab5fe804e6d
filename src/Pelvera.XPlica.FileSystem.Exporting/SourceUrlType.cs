namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Specifies the source url types
	/// </summary>
	public enum SourceUrlType
	{
		/// <summary>
		/// Unknown type
		/// </summary>
		Unknown,
		/// <summary>
		/// File
		/// </summary>
		File,
		/// <summary>
		/// Folder
		/// </summary>
		Folder
	}
}
