using System;
using System.Collections;

namespace Pelvera.XPlica.FileSystem.Exporting
{
	public partial class MetadataColumnList
	{
		/// <summary>
		/// Orders columns by DisplayName, without case under the current culture, as Contains
		/// expects; InternalName is not compared.
		/// </summary>
		int IComparer.Compare(object x, object y)
		{
			return string.Compare(((MetadataColumn)x).DisplayName, ((MetadataColumn)y).DisplayName, true, System.Threading.Thread.CurrentThread.CurrentCulture);
		}
	}
}
