using Microsoft.SharePoint;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	/// <summary>
	/// MetadataColumn defines all the necessary information of each available SharePoint column
	/// </summary>
	public struct MetadataColumn
	{
		public string DisplayName;
		public string InternalName;
		public bool IsCustomColumn;
		public SPFieldType ColumnType;

		/// <summary>
		/// Column initialisation
		/// </summary>
		/// <param name="displayName">Title of the column</param>
		/// <param name="internalName">Internal system name of the column</param>
		/// <param name="isCustomColumn">Defines whether its a custom column</param>
		/// <param name="columnType">Defines the kind of column (see SPFieldType)</param>
		public MetadataColumn(string displayName, string internalName, bool isCustomColumn, SPFieldType columnType)
		{
			// Null inputs become empty strings, so ToString and comparisons never receive a null
			// name.
			DisplayName = null != displayName ? displayName : "";
			InternalName = null != internalName ? internalName : "";
			IsCustomColumn = isCustomColumn;
			ColumnType = columnType;
		}

		public override string ToString()
		{
			return DisplayName;
		}

		/// <summary>
		/// A parameterless constructor in a struct needs C# 10 or later; it gives the defaults Text
		/// and not custom.
		/// </summary>
		public MetadataColumn()
		{
			DisplayName = "";
			InternalName = "";
			IsCustomColumn = false;
			ColumnType = SPFieldType.Text;
		}

		/// <summary>
		/// Methods that returns a friendlier column type name
		/// </summary>
		/// <param name="columnType">ColumnType as from SPFieldType</param>
		/// <returns>Friendlier column type name</returns>
		public static string GetColumnTypeDescription(SPFieldType columnType)
		{
			switch (columnType)
			{
				case SPFieldType.Text:
					return "Single line of text";
				case SPFieldType.Note:
					return "Multiple lines of text";
				case SPFieldType.DateTime:
					return "Date and Time";
				case SPFieldType.Choice:
					return "Choice (Drop-Down Menu/Radio Buttons)";
				case SPFieldType.Boolean:
					return "Yes/No";
				case SPFieldType.URL:
					return "Hyperlink or Picture";
				case SPFieldType.MultiChoice:
					return "Choice (Checkboxes)";
			}
			return columnType.ToString();
		}
	}
}
