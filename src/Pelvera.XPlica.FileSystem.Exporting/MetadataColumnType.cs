namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Metadata column type
	/// </summary>
	public enum MetadataColumnType
	{
		/// <summary>
		/// Specific metadata column(s)
		/// </summary>
		SpecificColumns = 2,
		/// <summary>
		/// Custom metadata column(s)
		/// </summary>
		CustomColumns = 1,
		/// <summary>
		/// System metadata column(s)
		/// </summary>
		SystemColumns = 4,
		/// <summary>
		/// Custom and system metadata column(s)
		/// </summary>
		AllColumns = CustomColumns | SystemColumns
	}
}
