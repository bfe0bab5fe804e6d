using System;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Version export type
	/// </summary>
	public enum ExportVersionType
	{	
		/// <summary>
		/// All Versions
		/// </summary>
		AllVersions,
		/// <summary>
		/// Specific Versions
		/// </summary>
		SpecificVersions,
		/// <summary>
		/// Latest Version only
		/// </summary>
		LatestVersion
	}
}
