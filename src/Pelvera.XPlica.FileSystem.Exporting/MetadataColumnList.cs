/*
 * Builds a sorted list of MetadataColumn entries from a SharePoint field collection, either from a
 * given set of internal names or by sorting every field into custom or system ones according to
 * MetadataColumnType flags. The list is its own comparer: each sort and each Contains lookup goes
 * through this type's Compare method, and Contains re-sorts before its binary search. Each
 * generation run clears the list, reports per-column problems and a final generated or failed
 * result on the tracker when one was supplied, and catches its exceptions and logs them.
 */
using System;
using System.Collections;

using Microsoft.SharePoint;

using Pelvera.Application;
using Pelvera.Application.Logging;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	public partial class MetadataColumnList : CollectionBase, IComparer
	{
		/// <summary>
		/// Flags from the last generation call, exposed by MetadataColumns.
		/// </summary>
		private MetadataColumnType _metadataColumns;

		private IErrorLogWriter errorLogWriter;
		/// <summary>
		/// May be null when the second constructor is used, so every use is guarded; errorLogWriter
		/// is used without a check.
		/// </summary>
		private IMetadataTracker tracker;

		public MetadataColumnList(IErrorLogWriter errorLogWriter, IMetadataTracker tracker)
		{
			this.errorLogWriter = errorLogWriter;
			this.tracker = tracker;
		}

		public MetadataColumnList(IErrorLogWriter errorLogWriter)
		{
			this.errorLogWriter = errorLogWriter;
			this.tracker = null;
		}

		/// <summary>
		/// Checks if a column already exists within the list based on it's DisplayName
		/// This method does not evaluate the column's InternalName
		/// </summary>
		/// <param name="displayName"></param>
		/// <returns></returns>
		public bool Contains(string displayName)
		{
			MetadataColumn column;

			// The probe carries only the display name; its internal name becomes empty and its
			// type Text.
			column = new MetadataColumn(displayName, null, false, SPFieldType.Text);

			// Sorting before each search keeps BinarySearch valid even after unsorted adds, but
			// costs a full sort per call, which the loops in GetUniqueDisplayName and the
			// generation methods repeat.
			InnerList.Sort(this);
			int index = InnerList.BinarySearch(column, this);
			return index >= 0;
		}

		/// <summary>
		/// GetUniqueDisplayName checks if the given DisplayName already exists in the 
		/// current list and returns a unique one base on it is existance
		/// </summary>
		/// <param name="displayName"></param>
		/// <returns></returns>
		public string GetUniqueDisplayName(string displayName)
		{
			string result;
			int counter;

			result = displayName;
			counter = 1;


			// Suffixes start at 1 and climb until free: if Status and Status_1 exist, Status gives
			// Status_2. The returned name is not added to the list.
			if (Contains(displayName))
			{
				do
				{
					result = string.Format("{0}_{1}", displayName, Convert.ToString(counter));
					counter++;
				}
				while(Contains(result));
			}

			return result;
		}

		public MetadataColumnType MetadataColumns
		{
			get
			{
				return _metadataColumns;
			}
		}

		/// <summary>
		/// Adds the field found for each requested internal name, skipping null names, names whose
		/// lookup throws and titles already in the list; without the SpecificColumns flag, or with
		/// either argument null, nothing is added.
		/// </summary>
		public void GenerateMetadataColumnList(MetadataColumnType MetadataColumns, SPFieldCollection fields, string[] internalNames)
		{
			SPField column;
			bool result;
			string internalName, error;

			result = true;
			error = null;
			column = null;

			try
			{
				if (null != tracker)
				{
					tracker.ActionName = "Metadata Column List Generation";
					tracker.ActionResult = 0;
				}

				_metadataColumns = MetadataColumns;
				InnerList.Clear();

				// Failing this test makes the run fail, with -511 tracked before the final result.
				if (null != internalNames && null != fields && ((_metadataColumns & MetadataColumnType.SpecificColumns) != 0))
				{
					for (int i = 0; i < internalNames.Length; i++)
					{
						internalName = internalNames[i];
						if (null != internalName)
						{
							MetadataColumn newColumn;
							try
							{
								// A throwing lookup is tracked as -512 but does not stop the loop;
								// result turns false, so the run ends as -510 with the remark
								// Generated with errors, even if other columns were added.
								column = fields.GetFieldByInternalName(internalName);
							}
							catch (Exception)
							{
								result = false;
								if (null != tracker)
								{
									tracker.ActionResult = -512;
									tracker.ColumnName = internalName;
									tracker.MetadataRemarks = "Column is not found";
									tracker.TrackMetadata();
								}
							}

							if (null != column)
							{
								if (!Contains(column.Title))
								{
									// A field counts as custom when it is reorderable, visible and
									// not from the base type; otherwise it is still added, marked
									// as not custom.
									if (column.Reorderable && !column.Hidden && !column.FromBaseType)
									{
										newColumn = new MetadataColumn(column.Title, column.InternalName, true /* IsCustomField*/, column.Type);
										InnerList.Add(newColumn);
									}
									else
									{
										MetadataColumn metadataColumn;
										metadataColumn = new MetadataColumn(column.Title, column.InternalName, false /* IsCustomField*/, column.Type);
										InnerList.Add(metadataColumn);
									}
								}
								else
								{
									if (null != tracker)
									{
										tracker.ActionResult = -513;
										tracker.ColumnName = column.Title;
										tracker.MetadataRemarks = "Already exists";
										tracker.TrackMetadata();
									}
								}
								// A later lookup that throws leaves column untouched, so without
								// this reset the previous field would be processed again.
								column = null;
							}
							else
							{
								errorLogWriter.WriteToLog("MetadataColumnList", "GenerateMetadataColumnList2 - internal name failure", internalName);
							}
						}
						else
						{
							errorLogWriter.WriteToLog("MetadataColumnList", "GenerateMetadataColumnList2 - internal name is null ", (string)null);
						}
					}
					// The requested order is not kept; the list ends up in comparer order.
					InnerList.Sort(this);
					InnerList.TrimToSize();
					if (!result)
						error = "Generated with errors";
				}
				else
				{
					result = false;
					error = "Could not be generated";

					if (null != tracker)
					{
						tracker.ActionResult = -511;
						tracker.ColumnName = "";
						tracker.MetadataRemarks = "Internal Columns Array is null or fields collection is null or MetadataColumnType is not specific columns";
						tracker.TrackMetadata();
					}
					errorLogWriter.WriteToLog("MetadataColumnList", "GenerateMetadataColumnList2", "Internal Columns Array is null or fields collection is null or MetadataColumnType is not specific columns");
				}
			}
			catch (Exception ex)
			{
				result = false;
				error = ex.Message;
				errorLogWriter.WriteToLog("MetadataColumnList", "GenerateMetadataColumnList2", ex.Source);
				errorLogWriter.WriteToLog("MetadataColumnList", "GenerateMetadataColumnList2", ex.Message);
				errorLogWriter.WriteToLog("MetadataColumnList", "GenerateMetadataColumnList2", ex.StackTrace);
			}
			finally
			{
				// The final tracking always sets 510 with Generated, or -510 with the error text,
				// replacing any per-column code.
				if (null != tracker)
				{
					tracker.ColumnName = "";
					if (!result)
					{
						tracker.ActionResult = -510;
						tracker.MetadataRemarks = error;
					}
					else
					{
						tracker.ActionResult = 510;
						tracker.MetadataRemarks = "Generated";
					}
					tracker.TrackMetadata();
				}
			}
		}

		/// <summary>
		/// Walks every field: custom ones are added when CustomColumns is set, system ones when
		/// SystemColumns is set, and only system ones are checked against titles already listed.
		/// </summary>
		public void GenerateMetadataColumnList(MetadataColumnType MetadataColumns, SPFieldCollection fields)
		{
			bool result;
			string error;

			result = true;
			error = null;

			try
			{
				if (null != tracker)
				{
					tracker.ActionName = "Metadata Column List Generation";
					tracker.ActionResult = 0;
				}

				_metadataColumns = MetadataColumns;
				InnerList.Clear();

				IEnumerator enumerator;
				SPField column;
				MetadataColumn metadataColumn;

				// A null fields collection throws here and ends in the catch with a -510 result.
				enumerator = fields.GetEnumerator();
				while (enumerator.MoveNext())
				{
					column = enumerator.Current as SPField;

					if (column.Reorderable && !column.Hidden && !column.FromBaseType)
					{
						//If CustomColumns Is Set
						if ((_metadataColumns & MetadataColumnType.CustomColumns) != 0)
						{
							metadataColumn = new MetadataColumn(column.Title, column.InternalName, true, column.Type);
							InnerList.Add(metadataColumn);
						}
					}
					else
					{
						//If SystemColumns Is Set
						if ((_metadataColumns & MetadataColumnType.SystemColumns) != 0)
						{
							if (!Contains(column.Title))
							{
								metadataColumn = new MetadataColumn(column.Title, column.InternalName, false, column.Type);
								InnerList.Add(metadataColumn);
							}
							else
							{
								if (null != tracker)
								{
									tracker.ActionResult = -513;
									tracker.ColumnName = column.Title;
									tracker.MetadataRemarks = "Already exists";
									tracker.TrackMetadata();
								}
							}
						}
					}
				}
				InnerList.Sort(this);
				InnerList.TrimToSize();
			}
			catch (Exception ex)
			{
				result = false;
				error = ex.Message;
				errorLogWriter.WriteToLog("ExportController", "GenerateMetadataColumnList", ex.Message);
			}
			finally
			{
				if (null != tracker)
				{
					tracker.ColumnName = "";
					if (!result)
					{
						tracker.ActionResult = -510;
						tracker.MetadataRemarks = error;
					}
					else
					{
						tracker.ActionResult = 510;
						tracker.MetadataRemarks = "Generated";
					}
					tracker.TrackMetadata();
				}
			}
		}

		/// <summary>
		/// CollectionBase calls this before a value is inserted or replaced, so only MetadataColumn
		/// values enter the list; anything else throws ArgumentException.
		/// </summary>
		protected override void OnValidate(object value)
		{
			if (!(value is MetadataColumn)) 
			{
				if (null != tracker)
					tracker.MetadataRemarks = "Value must be of type MetadataColumn structure";

				throw new ArgumentException ("Value must be of type MetadataColumn structure","Value");
			}
		}
	}
}
