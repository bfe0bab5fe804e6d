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
	}
}
