// Stand-in for the SharePoint server object model: a site collection of the farm folder.
using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Microsoft.SharePoint.Farm;

namespace Microsoft.SharePoint
{
    /// <summary>
    /// A site collection, found from any URL inside it (site, web, library, folder or file, in any
    /// case) or from its id. OpenWeb returns the deepest web that holds the URL.
    /// </summary>
    public class SPSite
    {
        private readonly WebLocation location;

        public SPSite(string requestUrl)
        {
            if (requestUrl == null) throw new ArgumentNullException("requestUrl");
            Uri uri;
            if (!Uri.TryCreate(requestUrl.Trim(), UriKind.Absolute, out uri))
                throw new ArgumentException("'" + requestUrl + "' is not an absolute URL.", "requestUrl");
            VirtualServerInfo vs = Store.FindVirtualServer(uri);
            if (vs == null)
                throw new FileNotFoundException("No virtual server of the farm answers '" + requestUrl + "'.");
            location = Store.FindWeb(vs, Uri.UnescapeDataString(uri.AbsolutePath));
            if (location == null)
                throw new FileNotFoundException("No site collection of the farm holds '" + requestUrl + "'.");
        }

        public SPSite(Guid id)
        {
            foreach (VirtualServerInfo vs in Store.VirtualServers())
            {
                foreach (string dir in Directory.GetDirectories(vs.Dir, "*", SearchOption.AllDirectories).Concat(new[] { vs.Dir }))
                {
                    if (Store.IsSite(dir) && Store.IsWeb(dir)
                        && Sidecar.Load(Path.Combine(dir, Store.SiteFile)).GetGuid("id", "site:" + dir.Substring(Store.Root.Length)) == id)
                    {
                        location = new WebLocation(vs, dir, dir);
                        return;
                    }
                }
            }
            throw new FileNotFoundException("No site collection of the farm has the id " + id.ToString("B") + ".");
        }

        internal SPSite(WebLocation location) { this.location = location; }

        /// <summary>The web that holds the URL given to the constructor.</summary>
        public SPWeb OpenWeb()
        {
            var web = new SPWeb(location.VirtualServer, location.WebDir);
            RpcListener.EnsureStarted(location.VirtualServer.Port);
            return web;
        }

        public void Dispose() { }
    }

    /// <summary>The site collections of a virtual server (folders holding _site.txt and _web.txt).</summary>
    public class SPSiteCollection : IEnumerable
    {
        private readonly VirtualServerInfo vs;

        internal SPSiteCollection(VirtualServerInfo vs) { this.vs = vs; }

        private List<SPSite> Items()
        {
            var sites = new List<SPSite>();
            Collect(vs.Dir, sites);
            return sites;
        }

        private void Collect(string dir, List<SPSite> sites)
        {
            if (Store.IsSite(dir) && Store.IsWeb(dir)) sites.Add(new SPSite(new WebLocation(vs, dir, dir)));
            foreach (string child in Store.ContentFolders(dir).Where(d => !Store.IsList(d))) Collect(child, sites);
        }

        public int Count { get { return Items().Count; } }

        public IEnumerator GetEnumerator() { return Items().GetEnumerator(); }
    }
}
