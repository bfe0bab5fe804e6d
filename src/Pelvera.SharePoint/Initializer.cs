using System;
using Microsoft.SharePoint.Administration;
namespace Pelvera.SharePoint
{
	/// <summary>
	/// This class is used to initialize and terminate SP portal API.
	/// </summary>
	public class Initializer
	{
		#region "public interfaces"

		/// <summary>
		/// This interface is used to initialize SP objects.
		/// </summary>
		/// <returns>0/1 suggesting the initialized result</returns>
		public static int Initialize()
		{
			// Zero means success and one means failure; every step below sets the same flag, so a
			// caller cannot tell which step failed.
			int initializeResult=0; //This indicates the initialization result. 

			try
			{
				// The runtime setup runs before CoInitialize so the native side is ready when COM
				// is brought up.
				Module.__crt_dll_initialize();

				//It is important to call CoInitialize before using the API
				if(Module.CoInitialize(IntPtr.Zero)<0)
				{
					// A negative HRESULT counts as failure, but the global admin is still created,
					// so a one here can leave it non-null.
					initializeResult=1;
				}
				//The SPGlobalAdmin must be instantiated.
				Pelvera.SharePoint.Administration.VirtualServer.globalAdmin = new Microsoft.SharePoint.Administration.SPGlobalAdmin();
			}
			catch(Exception)
			{
				// Any exception, including one from the SPGlobalAdmin constructor, is reported as
				// one and never rethrown.
				initializeResult = 1;
			}
			return initializeResult;
		}

		/// <summary>
		/// This interface is used to terminate SP objects.
		/// </summary>
		/// <returns>0/1 suggesting the terminate result</returns>
		public static int Terminate()
		{
			// Same convention as Initialize: zero for success, one for any exception.
			int terminateResult=0;  //This indicates the termination result.

			try
			{
				// If Initialize was never called or failed, the null reference here throws, the
				// later steps are skipped and one is returned.
				Pelvera.SharePoint.Administration.VirtualServer.globalAdmin.Close();
				Pelvera.SharePoint.Administration.VirtualServer.globalAdmin.Dispose();
				Pelvera.SharePoint.Administration.VirtualServer.globalAdmin = null;

				// The admin object is released before the runtime and COM are torn down, the
				// reverse of the order in Initialize.
				Module.__crt_dll_terminate();

				Module.CoUninitialize();
			}
			catch(Exception)
			{
				terminateResult= 1;
			}
			return terminateResult;
		}
		#endregion
	}
}
