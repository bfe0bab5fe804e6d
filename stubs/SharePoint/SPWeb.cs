// Stand-in for the SharePoint server object model: a web (a folder of the farm holding _web.txt).
using System;
using System.Collections;
using System.IO;
using System.Linq;
using Microsoft.SharePoint.Farm;

namespace Microsoft.SharePoint
{
    /// <summary>A web: its lists are the folders holding _list.txt, its sub-webs those holding _web.txt.</summary>
    public class SPWeb : IDisposable
    {
        internal readonly VirtualServerInfo VirtualServer;
        internal readonly string Dir;
        private bool includeSupportingFolders = true;

        internal SPWeb(VirtualServerInfo vs, string dir)
        {
            VirtualServer = vs;
            Dir = dir;
        }

        private Sidecar Settings { get { return Sidecar.Load(Path.Combine(Dir, Store.WebFile)); } }

        /// <summary>Server-relative URL: "/" for a root web, "/sites/team" otherwise.</summary>
        internal string ServerRelativeUrl { get { return Store.ServerRelative(VirtualServer, Dir); } }

        /// <summary>Absolute URL with no trailing slash, e.g. http://localhost:8101/sites/team.</summary>
        public string Url
        {
            get
            {
                string rel = ServerRelativeUrl;
                return "http://localhost:" + VirtualServer.Port + (rel == "/" ? "" : rel);
            }
        }

        public Guid ID { get { return Settings.GetGuid("id", "web:" + VirtualServer.Port + ServerRelativeUrl); } }

        public string Title { get { return Settings.Get("title", ""); } }

        /// <summary>The last segment of the web's URL; empty for the top-level web of a server.</summary>
        public string Name
        {
            get
            {
                string rel = ServerRelativeUrl;
                return rel.Substring(rel.LastIndexOf('/') + 1);
            }
        }

        public string WebTemplate { get { return Settings.Get("template", "STS"); } }

        /// <summary>"templateid=" of _web.txt (default 1, the team site template).</summary>
        public int WebTemplateId { get { return Settings.GetInt("templateid", 1); } }

        public int Configuration { get { return Settings.GetInt("configuration", 0); } }

        public bool PortalMember { get { return Settings.GetBool("portalmember", false); } }

        public bool AllowUnsafeUpdates { get; set; }

        /// <summary>When False, the "Forms" folder of each library is left out of SubFolders.</summary>
        public bool IncludeSupportingFolders
        {
            get { return includeSupportingFolders; }
            set { includeSupportingFolders = value; }
        }

        public SPListCollection Lists { get { return new SPListCollection(this); } }

        public SPWebCollection Webs { get { return new SPWebCollection(this); } }

        public SPFolderCollection Folders { get { return new SPFolderCollection(RootFolder); } }

        public SPUserCollection AllUsers { get { return new SPUserCollection(); } }

        public SPUser CurrentUser { get { return new SPUser(Store.CurrentLogin); } }

        public SPRegionalSettings RegionalSettings { get { return new SPRegionalSettings(Settings.Get("timezone")); } }

        internal SPFolder RootFolder { get { return new SPFolder(this, null, Dir, ""); } }

        /// <summary>The folder at an absolute, server-relative or web-relative URL; Exists is False when there is none.</summary>
        public SPFolder GetFolder(string strUrl)
        {
            string rel = ToWebRelative(strUrl);
            if (rel == null) return new SPFolder(this, null, null, strUrl ?? "");
            if (rel.Length == 0) return RootFolder;
            Located at = Locate(rel);
            if (at == null || !Directory.Exists(at.Path)) return new SPFolder(this, null, null, rel);
            return new SPFolder(this, at.ListDir, at.Path, at.Url);
        }

        /// <summary>The file at an absolute, server-relative or web-relative URL; Exists is False when there is none.</summary>
        public SPFile GetFile(string strUrl)
        {
            string rel = ToWebRelative(strUrl);
            Located at = rel == null || rel.Length == 0 ? null : Locate(rel);
            if (at == null || !File.Exists(at.Path) || !Store.IsContentFile(at.Path))
                return new SPFile(this, null, null, rel ?? strUrl ?? "");
            return new SPFile(this, at.ListDir, at.Path, at.Url);
        }

        public void Close() { }

        public void Dispose() { }

        // ---- URL handling ----------------------------------------------------------------------

        /// <summary>
        /// An absolute, server-relative ("/...") or web-relative URL turned into a web-relative
        /// path without leading or trailing "/"; null when it lies outside this web.
        /// </summary>
        internal string ToWebRelative(string url)
        {
            if (url == null) return null;
            url = url.Trim().Replace('\\', '/');
            Uri abs;
            if ((url.StartsWith("http://", StringComparison.OrdinalIgnoreCase) || url.StartsWith("https://", StringComparison.OrdinalIgnoreCase))
                && Uri.TryCreate(url, UriKind.Absolute, out abs))
            {
                if (!Store.IsLocalHost(abs.Host) || abs.Port != VirtualServer.Port) return null;
                url = Uri.UnescapeDataString(abs.AbsolutePath);
            }
            if (url.StartsWith("/"))
            {
                string web = ServerRelativeUrl.TrimEnd('/');
                string path = "/" + url.Trim('/');
                if (web.Length == 0) return path.Substring(1);
                if (path.Equals(web, StringComparison.OrdinalIgnoreCase)) return "";
                if (!path.StartsWith(web + "/", StringComparison.OrdinalIgnoreCase)) return null;
                return path.Substring(web.Length + 1);
            }
            return url.Trim('/');
        }

        internal sealed class Located
        {
            public string ListDir;
            public string Path;
            public string Url;
        }

        /// <summary>
        /// Finds a web-relative path: its first segment names a list of this web, the rest its
        /// folders and file, each matched without case. The URL returned has the stored casing.
        /// </summary>
        internal Located Locate(string rel)
        {
            string[] segs = Store.Segments(rel);
            if (segs.Length == 0) return null;
            string listDir = Store.Child(Dir, segs[0]);
            if (listDir == null || !Store.IsList(listDir)) return null;
            string path = listDir;
            string url = Path.GetFileName(listDir);
            for (int i = 1; i < segs.Length; i++)
            {
                string next = Store.Child(path, segs[i]);
                if (next == null && i == segs.Length - 1)
                {
                    next = Store.ChildFile(path, segs[i]);
                    if (next == null) next = Path.Combine(path, segs[i]);
                }
                if (next == null) return null;
                path = next;
                url += "/" + Path.GetFileName(next);
            }
            return new Located { ListDir = listDir, Path = path, Url = url };
        }

        /// <summary>Where a web-relative path would be, for creating it: the parent must exist.</summary>
        internal Located LocateNew(string rel)
        {
            string[] segs = Store.Segments(rel);
            if (segs.Length < 2) return null;
            Located parent = Locate(string.Join("/", segs.Take(segs.Length - 1)));
            if (parent == null || !Directory.Exists(parent.Path)) return null;
            Located at = Locate(rel);
            return at ?? new Located { ListDir = parent.ListDir, Path = Path.Combine(parent.Path, segs[segs.Length - 1]), Url = parent.Url + "/" + segs[segs.Length - 1] };
        }
    }

    /// <summary>The sub-webs of a web (its child folders holding _web.txt and no _site.txt).</summary>
    public class SPWebCollection : IEnumerable
    {
        private readonly SPWeb parent;

        internal SPWebCollection(SPWeb parent) { this.parent = parent; }

        private System.Collections.Generic.List<SPWeb> Items()
        {
            return Store.ContentFolders(parent.Dir).Where(d => Store.IsWeb(d) && !Store.IsSite(d))
                .Select(d => new SPWeb(parent.VirtualServer, d)).ToList();
        }

        public int Count { get { return Items().Count; } }

        public IEnumerator GetEnumerator() { return Items().GetEnumerator(); }
    }

    /// <summary>The lists of a web.</summary>
    public class SPListCollection
    {
        private readonly SPWeb web;

        internal SPListCollection(SPWeb web) { this.web = web; }

        public bool IncludeRootFolder { get; set; }

        public int Count { get { return Directory.GetDirectories(web.Dir).Count(Store.IsList); } }

        /// <summary>The list with this id; throws when the web has none.</summary>
        public SPList GetList(Guid uniqueID, bool fetchMetadata)
        {
            foreach (string dir in Directory.GetDirectories(web.Dir).Where(Store.IsList))
            {
                SPList list = SPList.Create(web, dir);
                if (list.ID == uniqueID) return list;
            }
            throw new ArgumentException("The web " + web.Url + " has no list with the id " + uniqueID.ToString("B") + ".");
        }
    }
}
