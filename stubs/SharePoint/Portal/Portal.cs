// Stand-in for the SharePoint server object model: the portal server's types. This farm has no
// portal: the topology lists no portal site and every portal lookup throws "no portal".
using System;
using System.Collections;

namespace Microsoft.SharePoint.Portal
{
    /// <summary>Portal context; never made, since the farm has no portal.</summary>
    public class PortalContext
    {
        private PortalContext() { }
    }

    public static class PortalApplication
    {
        /// <summary>Throws: the farm has no portal.</summary>
        public static PortalContext GetContext(Guid portalSiteId)
        {
            throw new InvalidOperationException("No portal: this SharePoint farm has no portal site (" + portalSiteId.ToString("B") + ").");
        }
    }
}

namespace Microsoft.SharePoint.Portal.SiteData
{
    /// <summary>A portal area; never made, since the farm has no portal.</summary>
    public class Area
    {
        private Area() { }

        public ICollection Areas { get { return new ArrayList(); } }
    }

    public static class AreaManager
    {
        /// <summary>Throws: the farm has no portal.</summary>
        public static Area GetArea(Microsoft.SharePoint.Portal.PortalContext context, Guid areaId)
        {
            throw new InvalidOperationException("No portal: this SharePoint farm has no portal areas.");
        }
    }
}

namespace Microsoft.SharePoint.Portal.Topology
{
    /// <summary>The portal topology: no portal sites.</summary>
    public class TopologyManager
    {
        public ICollection PortalSites { get { return new ArrayList(); } }
    }

    /// <summary>A portal site; never made, since the farm has no portal.</summary>
    public class PortalSite
    {
        private PortalSite() { }

        public Guid ID { get { return Guid.Empty; } }

        public VirtualServer VirtualServer { get { return null; } }
    }

    /// <summary>The virtual server of a portal site; never made.</summary>
    public class VirtualServer
    {
        private VirtualServer() { }

        public Guid ID { get { return Guid.Empty; } }
    }
}
