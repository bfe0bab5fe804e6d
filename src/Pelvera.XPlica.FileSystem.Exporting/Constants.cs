namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// Constants of the export engine
	/// </summary>
	public sealed class Constants
	{
		private Constants()
		{
		}

		/// <summary>
		/// Internal names of built-in SharePoint columns
		/// </summary>
		public sealed class SPBuiltInFields
		{
			private SPBuiltInFields()
			{
			}

			/// <summary>
			/// Check-in comment of a document
			/// </summary>
			public const string CheckInComment = "_CheckinComment";
		}
	}
}
