namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// This interface provides the export structure
	/// </summary>
	public interface IExportStructure
	{
		/// <summary>
		/// Creates parent list, in addition to pre-existing folder structure setting
		/// </summary>
		bool CreateParentFolder{get;set;}
	}
}
