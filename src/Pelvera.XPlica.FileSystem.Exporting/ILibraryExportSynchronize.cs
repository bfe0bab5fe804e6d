namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Library export synchronization interface
	/// </summary>
	public interface ILibraryExportSynchronize : IExportSynchronize
	{
		/// <summary>
		/// Enable/disable synchronization of Created Date, for file export
		/// </summary>
		bool SynchronizeCreatedDate
		{            
            // Read by the export when it writes each file, to decide whether to copy the source
            // Created date.
            get;
			set;
		}

		/// <summary>
		/// Enable/disable synchronization of Modified Date, for file export
		/// </summary>
		bool SynchronizeModifiedDate
		{            
            // Same as above, for the Modified date.
            get;
			set;
		}
	}
}
