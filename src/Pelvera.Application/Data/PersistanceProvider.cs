using System.IO;
using System.Management;
using Pelvera.Application.Logging;

namespace Pelvera.Application.Data
{
	/// <summary>Summary description for PersistanceProvider.</summary>
	public class PersistanceProvider
	{
		#region Constructors
		/// <summary>
		/// Has no state, so the constructor does nothing.
		/// </summary>
		public PersistanceProvider()
		{
		}
		#endregion

		/// <summary>
		/// Creates an empty database file; SQLite takes an empty file as an empty database. Fails
		/// if the file exists.
		/// </summary>
		public static void CreateDatabase(string path)
		{
			using(new FileStream(path, FileMode.CreateNew))
			{
			}
		}
	}
}
