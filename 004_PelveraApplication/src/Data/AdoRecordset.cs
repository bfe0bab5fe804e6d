using System;
using System.Runtime.InteropServices;
using System.Management;

namespace Pelvera.Application.Data
{
	#region AdoRecordset
	/// <summary>Wraps the built-in _Recordset interface to ADO.</summary>	
	/// <summary>
	/// Summary description for AdoRecordset.
	/// </summary>
	public  class  AdoRecordset 
	{
		AdoConnection connection;
		/// <summary>
		/// Raw pointer to the native ADO recordset interface; null means no recordset is held.
		/// </summary>
		unsafe private _Recordset * m_pRs;

		/// <summary>
		/// Gets the late binding Objuect from the Recordset collection
		/// </summary>
		public unsafe object GetLateBindingObject()
		{
			if (m_pRs != null )
			{
				// Detach hands the interface out of the smart pointer, so after this call the
				// recordset no longer holds it and the returned object owns that reference.
				IntPtr iunkRs = new IntPtr(m_pRs->Detach());
				// Wraps the detached IUnknown in a runtime callable wrapper for late bound use.
				return Marshal.GetObjectForIUnknown(iunkRs);
			}
			else
			{
				// Raised when no native recordset is held.
				throw new AdoRecordsetException("Recordset object is not initialized");
			}
		}
	}	
	#endregion
    /// <summary>
    /// Summary description for AdoRecordsetException.
    /// </summary>
    public class AdoRecordsetException : ApplicationException
    {
        #region Constructors
        public AdoRecordsetException(string message) : base(message)
        {
        }
        #endregion
    }

    /// <summary>
    /// Summary description for AdoFieldException.
    /// </summary>
    public class AdoFieldException : ApplicationException
    {
        #region Constructors
        public AdoFieldException(string message) : base(message)
        {
        }
        #endregion
    }
}
