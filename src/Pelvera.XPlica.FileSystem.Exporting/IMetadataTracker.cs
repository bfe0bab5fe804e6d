namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// This interface provides the metadata export status
	/// </summary>
	public interface IMetadataTracker
	{
		string ActionName{set;}

		int ActionResult{set;}

		string ColumnName{set;}
		
		string MetadataRemarks{set;}

		/// <summary>
		/// Called after the setters above, so a tracker sees one complete column status each time.
		/// </summary>
		void TrackMetadata();
	}
}
