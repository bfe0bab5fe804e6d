namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Specifies the output result of worksite export
	/// </summary>
	public enum ExportResult
	{
		/// <summary>
		/// Worksite export incomplete
		/// </summary>
		Incomplete,
		/// <summary>
		/// Worksite completed successfully
		/// </summary>
		Complete,
		/// <summary>
		/// Worksite export incomplete by evaluation file count limit
		/// </summary>
		InCompleteByEvalLimit,
		/// <summary>
		/// Worksite export incomplete by cancellation
		/// </summary>
		InCompleteByCancellation,
		/// <summary>
		/// Couldn't continue to process the export successfully
		/// </summary>
		CouldntContinue
	}
}
