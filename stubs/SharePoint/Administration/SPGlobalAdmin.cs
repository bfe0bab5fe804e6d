// Stand-in for the SharePoint server object model: farm administration over the folder named by
// XPLICA_SHAREPOINT_FARM (each folder named by a port number is a virtual server).
using System;
using System.Collections;
using System.Linq;
using Microsoft.SharePoint.Farm;

namespace Microsoft.SharePoint.Administration
{
    /// <summary>The farm. The constructor throws when XPLICA_SHAREPOINT_FARM names no folder.</summary>
    public class SPGlobalAdmin : IDisposable
    {
        private readonly string root;

        public SPGlobalAdmin()
        {
            root = Store.Root;
        }

        public SPVirtualServerCollection VirtualServers { get { return new SPVirtualServerCollection(); } }

        /// <summary>The virtual server answering this URL (this machine's names, its port); throws when there is none.</summary>
        public SPVirtualServer OpenVirtualServer(Uri uri)
        {
            VirtualServerInfo vs = Store.FindVirtualServer(uri);
            if (vs == null) throw new ArgumentException("No virtual server of the farm answers '" + uri + "'.");
            return new SPVirtualServer(vs);
        }

        /// <summary>"version=" of farm.txt (default 6.0.2.6411).</summary>
        public Version Version
        {
            get
            {
                Version v;
                return Version.TryParse(Store.FarmSettings.Get("version", "6.0.2.6411").Trim(), out v) ? v : new Version(6, 0, 2, 6411);
            }
        }

        /// <summary>"language=" of farm.txt (default English).</summary>
        public SPLanguage ServerLanguage { get { return new SPLanguage(Store.FarmSettings.Get("language", "English")); } }

        public void Close() { }

        public void Dispose() { }
    }

    /// <summary>The virtual servers of the farm, by port.</summary>
    public class SPVirtualServerCollection : IEnumerable
    {
        internal SPVirtualServerCollection() { }

        public IEnumerator GetEnumerator()
        {
            return Store.VirtualServers().Select(v => new SPVirtualServer(v)).ToList().GetEnumerator();
        }
    }

    /// <summary>A virtual server: http://localhost:&lt;port&gt;/, its id and state from _vs.txt.</summary>
    public class SPVirtualServer
    {
        private readonly VirtualServerInfo info;

        internal SPVirtualServer(VirtualServerInfo info) { this.info = info; }

        public Uri Url { get { return info.Url; } }

        public SPVirtualServerState State { get { return info.State; } }

        public Guid VirtualServerId { get { return info.Id; } }

        /// <summary>The site collections of this server.</summary>
        public SPSiteCollection Sites { get { return new SPSiteCollection(info); } }
    }
}
