namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Export synchronization interface
	/// </summary>
	public interface IExportSynchronize
	{
		/// <summary>
		/// Enable/disable the whole export synchronization 
		/// </summary>
		bool EnableSynchronize
		{            
            // Master switch over the individual date settings.
            get;
			set;
		}
	}
}
