using System;
using System.Collections;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint;

namespace Pelvera.SharePoint.Administration
{
	#region enums

	/// <summary>
	/// This enum defines what state is currently assigned to the Virtual Server.
	/// </summary>
	public enum IISServerState 
	{
		/// <summary>
		/// Values run from one to seven, so a cast integer maps onto a member only in that range;
		/// zero has no member.
		/// </summary>
		Starting = 1,
		Started = 2,
		Stopping = 3,
		Stopped = 4,
		Pausing = 5,
		Paused = 6,
		Continuing = 7
	};
	#endregion enums

	/// <summary>
	/// This class defines the contents for returning virtual server's state.
	/// The virtual server specified will exist for servicing requests, or in the configuration database.
	/// </summary>
	public partial class VirtualServer
	{
		#region class variables

		/// <summary>
		/// Reference of the SPGlobalAdmin, which holds the properties and methods for changing settings at the server-farm level.
		/// </summary>
		internal static SPGlobalAdmin globalAdmin =null;

		/// <summary>
		/// This property return the instance of SPGlobalAdmin.
		/// </summary>
		public static SPGlobalAdmin GlobalAdmin
		{
			get
			{
				// Stays null until Initializer.Initialize succeeds and again after Terminate.
				return globalAdmin;
			}
		}

		/// <summary>
		/// This property gets the type of installation that is present in the system.
		/// </summary>
		public static string SPType
		{

			get
			{
				// Returns an empty string only if the registry check throws; otherwise one of the
				// two edition names.
				string type="";
				try
				{
					//To identify the type of installation.
					if(IsPortalServer())
					{
						// The portal name is chosen whenever the portal registry key and its
						// InstallPath value are present.
						type ="SharePoint Portal Server";
					}
					else
					{
						type="Windows SharePoint Services";
					}
				}
				catch(Exception)
				{
					type="";
				}
				return type;

			}
		}
			
		/// <summary>
		/// This property gets the SP Server version.
		/// </summary>
		public static string SPVersion
		{
			get
			{
				// Empty when Initialize has not run, because the shared admin is then null.
				string version="";
				try
				{
					if(null!=globalAdmin)
					{
						// The version is read from the shared admin, not from a fresh instance, so
						// it depends on Initialize.
						version= globalAdmin.Version.ToString();
					}

				}
				catch(Exception)
				{
					version ="";
				}
				return version;
			}
		}
		
		/// <summary>
		/// This property gets the underlying language-specific resource files, which when combined with the language-neutral assemblies.
		/// </summary>
		public static string SPServerLanguage
		{
			get
			{
				// Empty when the shared admin is null or reading the language throws.
				string displayName="";
				try
				{
					if(null!=globalAdmin)
					{
						displayName= globalAdmin.ServerLanguage.DisplayName.ToString();
					}

				}
				catch(Exception)
				{
					displayName ="";
				}

				return displayName;
		}
		}

		#endregion class variables

		#region public interfaces

		/// <summary>
		/// This interface is used to check whether SharePoint Portal Server is installed on the system.
		/// </summary>
		/// <returns>TRUE/FALSE</returns>
		public static bool IsPortalServer()
		{
			RegistryKey regKey = null;
			bool isPortalInstalled = false;

			try
			{
				// Only the key and its InstallPath value are checked; their contents are not read.
				regKey = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\MICROSOFT\SHAREPOINT PORTAL SERVER");

				if((null!=regKey) && (null!=regKey.GetValue("InstallPath")))
				{
					isPortalInstalled = true;
				}
			}
			catch(Exception )
			{
				// A missing key returns null rather than throwing, so this path covers access
				// errors.
				isPortalInstalled=false;
			}
			finally
			{
				// The key is closed on every path, including when GetValue throws.
				if (null!=regKey)
				{
					regKey.Close();
				}
			}

			return isPortalInstalled;
		}

		/// <summary>
		/// This interface is used to Determine whether or not a virtual server exists in the configuration database.
		/// </summary>
		/// <param name="virtualServer">An instance of SharePoint virtual server</param>
		/// <returns>TRUE/FALSE</returns>
		public static bool DoesVirtualServerInConfigDB(SPVirtualServer virtualServer)
		{
			SPWeb web=null;
			SPSite site=null;
			bool virtualServerExists=false;

			try
			{
				//This statement determines whether a virtual server exist in configuration DB or not.
				site= new SPSite(virtualServer.Url.ToString());
				web= site.OpenWeb();

				//This statement determines whether the object is not null. 
				if(null!=web)
				{
					//It is very important to call close and dispose methods of the SPWeb object.
					web.Close();
					web.Dispose();
					web=null;

					virtualServerExists=true;
				}
				else
				{
					// A thrown exception, such as a null argument or an unreachable URL, also
					// yields false.
					virtualServerExists=false;
				}

			}
			catch(Exception )
			{
				virtualServerExists=false;
			}
			finally
			{
				if(null!=site)
				{
					site.Dispose();
				}
			}
			return virtualServerExists;
		}

		/// <summary>
		/// This interface is used to retrieve an SPVirtualServer instance by a virtual server given its GUID.
		/// </summary>
		/// <param name="virtualServerGuid">The GUID of a virtual server</param>
		/// <returns>Virtual server instance</returns>
		public static SPVirtualServer GetVirtualServer(Guid virtualServerGuid)
		{
			SPVirtualServer virtualServer=null;
			
			try
			{
				// A private admin instance is used, so this works without Initializer but creates
				// and closes one per call.
				SPGlobalAdmin admin = new SPGlobalAdmin();

				//This statement gets the Virtual server collection.
				SPVirtualServerCollection virtualServers = admin.VirtualServers;
				
				//This statement get the enumerator for virtual server collection.
				IEnumerator enumVirtualServer = virtualServers.GetEnumerator();

				//This statement traverses each and every virtual server.
				while (enumVirtualServer.MoveNext()) 
				{
					//This statement traverses each virtual server.
					virtualServer = enumVirtualServer.Current as SPVirtualServer;

					//This statement determines whethe the virtual server is accessible.
					if(	virtualServer.State!=SPVirtualServerState.NeedExtend && 
						virtualServer.State!=SPVirtualServerState.NeedUpgrade &&
						virtualServer.State!=SPVirtualServerState.Unsupported &&
						virtualServer.State!=SPVirtualServerState.Invalid)
					{
						Guid virtualServerGuidSv =virtualServer.VirtualServerId;
				
						if(virtualServerGuidSv.Equals(virtualServerGuid))
						{
							// The loop leaves on a match; with no match null is returned.
							break;
						}
					}
					virtualServer=null;
				}

				enumVirtualServer=null;

				//It is very important to call close and dispose methods of the SPGlobalAdmin object.
				virtualServers = null;
				admin.Close();
				admin.Dispose();
				admin=null;

			}
			catch(Exception exp)
			{
				// Rethrowing this way resets the stack trace, and the admin object is not closed
				// on this path.
				throw exp;
			}

			return virtualServer;
		}


		/// <summary>
		/// This interface is used to retrieve number of valid virtual servers.
		/// </summary>
		/// <param name="availableWebSiteCount">No. of web application</param>
		/// <param name="availableVirtualServerCount">No. of virtual server</param>
		/// <returns>virtual server count</returns>
		public static bool GetAvailableVirtualServerCount(out int availableWebSiteCount,out int availableVirtualServerCount)
		{
			SPGlobalAdmin admin=null;
			SPVirtualServer virtualServer=null;
			IEnumerator	   enumVirtualServers;
			bool result=false;
			
			try
			{
				//This statements initializes the out parameters.
				availableWebSiteCount=0;
				availableVirtualServerCount=0;
				admin=new SPGlobalAdmin();

				//This statement gets the enumerator for virtual server collection.
				enumVirtualServers = admin.VirtualServers.GetEnumerator();

				//This loop returns no. of virtual servers
				while(enumVirtualServers.MoveNext())
				{
					virtualServer= enumVirtualServers.Current as SPVirtualServer;

					if(null!=virtualServer)
					{
						// Stopped and Paused servers are left out of both counts.
						switch(GetServerState(virtualServer))
						{
							case IISServerState.Stopped:
								break;
							case IISServerState.Paused:
								break;
							default:
								// Counts every server not stopped or paused, whatever its
								// SharePoint state.
								availableWebSiteCount++;			//state set to NotStopped, NotPaused.	
								// The second test always holds when the first does, so only the
								// Ready state decides this count.
								if(	virtualServer.State==SPVirtualServerState.Ready &&
									virtualServer.State!=SPVirtualServerState.NeedExtend
									)
								{
									availableVirtualServerCount++;
								}
								break;
						}

					}

				}
				enumVirtualServers=null;
				result = true;
			}
			catch(Exception exp)
			{
				result=false;
				// Setting result has no effect here because the exception propagates; finally
				// still closes the admin.
				throw exp;
			}
			finally
			{
				// The null check covers the case where the SPGlobalAdmin constructor itself
				// throws.
				if (null!=admin)
				{
					admin.Close();
					admin.Dispose();
				}
			}
			return result;
		}
		
		#endregion public interfaces

	}
}
