using System;
using System.Collections;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;
using Microsoft.SharePoint.Portal;
using Microsoft.SharePoint.Portal.Topology;
using Microsoft.SharePoint.Portal.SiteData;
using TopologyPortalSite = Microsoft.SharePoint.Portal.Topology.PortalSite;

namespace Pelvera.SharePoint.Administration
{
	/// <summary>
	/// This class defines all interface related to portal site level operations.
	/// </summary>
	public class PortalSite:VirtualServer
	{
		#region public interfaces

		/// <summary>
		/// This interface is used to retrieve the instance of portal site.
		/// </summary>
		/// <param name="portalSiteGuid">Guid of portal site</param>
		/// <returns>An instance of portal site.</returns>
		public static object GetPortalSite(Guid portalSiteGuid)
		{
			TopologyPortalSite portalSite		= null;
			IEnumerator		 enumPortalSite	= null;
			TopologyManager  topologyManager	= new TopologyManager();
			// No try block here, so enumeration errors reach the caller.
			bool			 result			= false;

			//This statement get the enumerator for portal site collection.
			enumPortalSite = topologyManager.PortalSites.GetEnumerator();

			//This statement traverses each and every portal site.
			if (enumPortalSite.MoveNext())
			{
				do 
				{
					portalSite = enumPortalSite.Current as TopologyPortalSite;

					// The same GUID is compared against both the virtual server id and the portal
					// site id, so either kind of id finds the site.
					if(portalSite.VirtualServer.ID.Equals(portalSiteGuid))
					{
						result=true;
						break;
					}
					else if(	portalSite.ID.Equals(portalSiteGuid))
					{
						result=true;
						break;
					}
				} while (enumPortalSite.MoveNext());
			}
			//This return statement return the portal site object.
			return result==true?portalSite:null;

		}

		/// <summary>
		/// This interface is used to retrieve an SPVirtualServer instance by a virtual server given its GUID.
		/// </summary>
		/// <param name="virtualServerGuid">The GUID of a virtual server</param>
		/// <returns>Virtual server</returns>
		public static SPVirtualServer GetVirtualServer(Guid virtualServerGuid)
		{
			SPVirtualServer virtualServer=null;
			
			try
			{
				// A portal match lets a portal site id resolve to its virtual server; otherwise
				// the GUID is treated as a virtual server id.
				TopologyPortalSite portalSite =GetPortalSite(virtualServerGuid) as TopologyPortalSite;

				if(null!=portalSite)
				{
										
					SPGlobalAdmin admin = new SPGlobalAdmin();
				
					SPVirtualServerCollection virtualServers = admin.VirtualServers;
				
					if(null!=virtualServers)
					{

				
						//This statement get the enumerator for virtual server collection.
						IEnumerator enumVirtualServer = virtualServers.GetEnumerator();

						//This statement traverses each and every virtual server.
						while (enumVirtualServer.MoveNext()) 
						{
							
						virtualServer = enumVirtualServer.Current as SPVirtualServer;
						//This statement determines whethe the virtual server is accessible.
						if(	virtualServer.State!=SPVirtualServerState.NeedExtend && 
							virtualServer.State!=SPVirtualServerState.NeedUpgrade &&
							virtualServer.State!=SPVirtualServerState.Unsupported &&
							virtualServer.State!=SPVirtualServerState.Invalid)
						{
							Guid virtualServerGuidSv =virtualServer.VirtualServerId;
							Guid targetGuid=portalSite.VirtualServer.ID;
				
							//This statement determines whether the required virtual server is found
							if(virtualServerGuidSv.Equals(targetGuid))
							{
								// With no match null is returned, as in the base lookup.
								break;
							}
						}
						virtualServer=null;
					}

					enumVirtualServer=null;

					//It is very important to call close and dispose methods of the SPGlobalAdmin object.
					virtualServers = null;
					}
				
					// Skipped when an exception occurs earlier, leaving the admin object open.
					admin.Close();
					admin.Dispose();
					admin=null;

				}
				else
				{

					//This statement retrieves the virtual server instance.
					virtualServer=VirtualServer.GetVirtualServer(virtualServerGuid);
				}

			}
			catch(Exception exp)
			{
				throw exp;
			}

			return virtualServer;
		}

		/// <summary>
		/// This interface is used to retrieve an instance of area by the given area guid.
		/// </summary>
		/// <param name="areaGuid">Portal site guid</param>
		/// <returns>An instance of area object.</returns>
		public static object GetArea(Guid areaGuid)
		{
			// The GUID passed to PortalApplication.GetContext is also used to open the site, so it
			// must satisfy both calls.
			SPSite				siteObj = null;
			SPWeb				webObj = null;
			PortalContext		context=null;	
			Area				currentArea=null;

			try
			{
				//This statement gets the current portal context.
				context = PortalApplication.GetContext(areaGuid);

				// This statement gets the root web of the site.
				siteObj = new SPSite(areaGuid);
				webObj = siteObj.OpenWeb();

				// The area is looked up by the root web id, so the result is the area for that
				// root web.
				currentArea = AreaManager.GetArea(context, webObj.ID);
				
				//It is very important to call Dispose and close methods of the opened SPWeb object once done.
				webObj.Close();		
				webObj.Dispose();
				webObj=null;

				//Discards the reference.
				context=null;
			}
			catch(Exception exp)
			{
				throw exp;
			}
			finally
			{
				// If GetArea throws, the web is still open here.
				if(null!=webObj)
				{
					webObj.Close();
					webObj.Dispose();
				}
				if(null!=siteObj)
					siteObj.Dispose();
			}
			return  currentArea;
		}

		/// <summary>
		/// This interface is used to determine whether a Site is an area or not.
		/// </summary>
		/// <param name="url">Url of a site</param>
		/// <returns>TRUE/FALSE</returns>
		public static bool IsPortalMember(string url)
		{
			SPSite siteObj=null;
			SPWeb webObj=null;
			SPGlobalAdmin globalAdmin=null;
			TopologyPortalSite portalSite=null;
			SPVirtualServer virtualServer=null;
			Area portalArea=null;
			bool result=false;
			PortalContext portalContext = null;

			try
			{
				//This statement opens the area web taken by user,
				siteObj = new SPSite(url);
				webObj = siteObj.OpenWeb();

				// Only webs marked as portal members go on to the area lookup; others return
				// false.
				if(webObj.PortalMember)
				{
					try
					{
						globalAdmin = new SPGlobalAdmin();
						virtualServer = globalAdmin.OpenVirtualServer(new Uri(webObj.Url));
						// If no portal site matches, portalSite is null and the next line throws,
						// which is caught as false.
						portalSite= GetPortalSite(virtualServer.VirtualServerId) as TopologyPortalSite;
						portalContext = PortalApplication.GetContext(portalSite.ID);
						portalArea = AreaManager.GetArea(portalContext, webObj.ID);
						if(null!=portalArea)
						{
							result=true;
						}
					}
					catch(Exception)
					{
						result=false;
					}
					finally
					{
						portalArea=null;
						portalContext=null;
						portalSite=null;
						virtualServer=null;
						// If the SPGlobalAdmin constructor throws, this call throws from finally
						// and the outer catch returns false.
						globalAdmin.Close();
						globalAdmin.Dispose();
						globalAdmin=null;
					}
				}//(webObj.PortalMember)
			}
			catch(Exception)
			{
				result = false;
			}
			finally
			{
				if(null!=webObj)
				{
					// The web and its site are released on every path once opened.
					webObj.Close();
					webObj.Dispose();
				}
				if(null!=siteObj)
					siteObj.Dispose();
			}
			return result;
		}
		#endregion public interfaces
	}
}
