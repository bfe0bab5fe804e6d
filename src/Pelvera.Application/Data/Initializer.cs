/*
 * Runs paired start-up and shut-down calls on Module, each returning 0 normally and 1 on the
 * failure it checks.
 */
namespace Pelvera.Application.Data
{
	/// <summary>
	/// Summary description for Initializer.
	/// </summary>	
	public class Initializer
	{
		public unsafe static int Initialize()
		{
			int iResult =0;
			try
			{
				Module.__crt_dll_initialize();
				// A negative result here makes Initialize return 1.
				if(Module.CoInitialize(0)<0)
				{
					iResult =1;
				}
			}
			catch(System.Exception )
			{
				iResult =0;
			}
			return iResult;
		}
		public static int Terminate()
		{
			int iResult=0;
			try
			{
				Module.__crt_dll_terminate();
				Module.CoUninitialize();
			}
			catch(System.Exception )
			{
				// An exception from either shutdown call gives 1.
				iResult=1;
			}
			return iResult;
		}
	}
}
