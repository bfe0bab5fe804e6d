using System;
using System.Net;
using Microsoft.SharePoint.Administration;

namespace Pelvera.SharePoint.Administration
{
	public partial class VirtualServer
	{
		/// <summary>
		/// The state of the web site that serves a virtual server, as GetAvailableVirtualServerCount
		/// reads it: Stopped and Paused sites are left out of its counts. There is no IIS metabase to
		/// ask on this platform, so a site is taken as started when its URL names this machine
		/// (where the object model answers it) and as stopped otherwise; a server without a URL
		/// counts as stopped.
		/// </summary>
		/// <param name="virtualServer">A virtual server of the farm</param>
		/// <returns>Started or Stopped</returns>
		internal static IISServerState GetServerState(SPVirtualServer virtualServer)
		{
			if (null == virtualServer || null == virtualServer.Url)
			{
				return IISServerState.Stopped;
			}
			return IsThisMachine(virtualServer.Url.Host) ? IISServerState.Started : IISServerState.Stopped;
		}

		private static bool IsThisMachine(string host)
		{
			if (string.Equals(host, "localhost", StringComparison.OrdinalIgnoreCase)
				|| string.Equals(host, Environment.MachineName, StringComparison.OrdinalIgnoreCase))
			{
				return true;
			}
			try
			{
				IPAddress address;
				if (IPAddress.TryParse(host.Trim('[', ']'), out address))
				{
					if (IPAddress.IsLoopback(address))
					{
						return true;
					}
					foreach (IPAddress own in Dns.GetHostAddresses(Dns.GetHostName()))
					{
						if (own.Equals(address))
						{
							return true;
						}
					}
				}
			}
			catch (Exception)
			{
				// An address that cannot be checked counts as another machine's.
			}
			return false;
		}
	}
}
