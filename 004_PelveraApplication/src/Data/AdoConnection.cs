using System;
using System.Management;

namespace Pelvera.Application.Data
{
	#region AdoConnection
	/// <summary>
	/// Summary description for AdoConnection.
	/// Wraps the built-in _Connection interface to Microsoft Active Data Objects (ADO)
	/// </summary> 
	public class AdoConnection
    {
        private string _strProvider = "";
        private string _strExtendedProperties= "";
        private string _strDatabaseName = "";

        /// <summary>
        /// Raw pointer to the native ADO connection interface; it is not reference counted or
        /// released by this class, so its lifetime is managed outside it.
        /// </summary>
        unsafe internal _Connection *m_pCn;

        /// <summary>
        /// Provider and ExtendedProperties are plain stored strings; setting them does not touch
        /// the native connection.
        /// </summary>
        public string Provider
        {
            get
            {
                return _strProvider;
            }
            set
            {
                _strProvider = value;
            }
        }

        public string ExtendedProperties
        {
            get
            {
                return _strExtendedProperties;
            }
            set
            {
                _strExtendedProperties = value;
            }
        }
	}
	#endregion

    /// <summary>
    /// Summary description for AdoConnectionException.
    /// </summary>
    public class AdoConnectionException : ApplicationException
    {
        #region Constructors
        public AdoConnectionException(string message) : base(message)
        {
        }
        #endregion
    }
}
