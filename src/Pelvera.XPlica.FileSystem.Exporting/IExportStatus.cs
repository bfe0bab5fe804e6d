namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// This interface provides the export status
	/// </summary>
	public interface IExportStatus
	{
		/// <summary>
		/// Export activity name
		/// </summary>
		string ActionName{get;}

		/// <summary>
		/// Export activity happening status code
		/// </summary>
		int ActionResult{get;}

		/// <summary>
		/// Export activity happening status remarks
		/// </summary>
		string Remarks{get;}

		/// <summary>
		/// Export activity display name to show in the UI exporting status
		/// </summary>
		string ActionDisplayName{get;}

		/// <summary>
		/// Indicates whether the export activity is completed or not
		/// </summary>
		bool IsCompleted{get;}

		/// <summary>
		/// Export operation percentage completed
		/// </summary>
		int PercentageCompleted{get;}
	}
}
