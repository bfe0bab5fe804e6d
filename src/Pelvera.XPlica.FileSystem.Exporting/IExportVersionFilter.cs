using System;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Export version filter interface
	/// </summary>
	public interface IExportVersionFilter
	{
		/// <summary>
		/// Version ID of the file from where the version export will start
		/// </summary>
		int ExportVersionIDStartingFrom {get; set;}
		/// <summary>
		/// Version ID of the file where the version export will end
		/// </summary>
		int ExportVersionIDEndingTo {get; set;}
	}
}
