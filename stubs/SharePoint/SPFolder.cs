// Stand-in for the SharePoint server object model: a folder of a library (a plain folder of the farm).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.SharePoint.Farm;

namespace Microsoft.SharePoint
{
    /// <summary>A folder; one that does not exist has Exists False and no content.</summary>
    public class SPFolder
    {
        private readonly SPWeb web;
        internal readonly string ListDir;
        internal readonly string Dir;
        private readonly string url;

        internal SPFolder(SPWeb web, string listDir, string dir, string url)
        {
            this.web = web;
            ListDir = listDir;
            Dir = dir;
            this.url = url;
        }

        /// <summary>Web-relative, no leading "/" (e.g. "Shared Documents/Reports").</summary>
        public string Url { get { return url; } }

        public string Name { get { return url.Length == 0 ? "" : url.Substring(url.LastIndexOf('/') + 1); } }

        /// <summary>Leading "/" and the web's own path (e.g. "/sites/team/Shared Documents/Reports").</summary>
        public string ServerRelativeUrl
        {
            get
            {
                string w = web.ServerRelativeUrl;
                return url.Length == 0 ? w : w.TrimEnd('/') + "/" + url;
            }
        }

        public bool Exists { get { return Dir != null && Directory.Exists(Dir); } }

        public SPWeb ParentWeb { get { return web; } }

        public SPFileCollection Files { get { return new SPFileCollection(this); } }

        public SPFolderCollection SubFolders { get { return new SPFolderCollection(this); } }

        /// <summary>The id of the library that holds the folder, or Guid.Empty.</summary>
        public Guid ContainingDocumentLibrary
        {
            get { return ListDir == null ? Guid.Empty : SPList.Create(web, ListDir).ID; }
        }

        internal SPWeb Web { get { return web; } }

        internal void MustExist()
        {
            if (!Exists) throw new FileNotFoundException("The folder '" + url + "' does not exist.");
        }

        /// <summary>A leaf name is taken inside this folder; anything with a "/" as a URL of the web.</summary>
        internal string Resolve(string urlOrName)
        {
            if (urlOrName == null) throw new ArgumentNullException("urlOrName");
            string s = urlOrName.Replace('\\', '/');
            if (s.IndexOf('/') >= 0) return web.ToWebRelative(s);
            return url.Length == 0 ? s : url + "/" + s;
        }
    }

    /// <summary>The sub-folders of a folder (SPWeb.Folders: those of the web's root).</summary>
    public class SPFolderCollection : IEnumerable
    {
        private readonly SPFolder folder;

        internal SPFolderCollection(SPFolder folder) { this.folder = folder; }

        private List<SPFolder> Items()
        {
            var list = new List<SPFolder>();
            if (!folder.Exists) return list;
            if (folder.ListDir == null)
            {
                foreach (string d in Store.ContentFolders(folder.Dir).Where(Store.IsList))
                    list.Add(new SPFolder(folder.Web, d, d, Path.GetFileName(d)));
                return list;
            }
            foreach (string d in Store.ContentFolders(folder.Dir))
            {
                string name = Path.GetFileName(d);
                if (!folder.Web.IncludeSupportingFolders && folder.Dir == folder.ListDir
                    && name.Equals("Forms", StringComparison.OrdinalIgnoreCase))
                    continue;
                list.Add(new SPFolder(folder.Web, folder.ListDir, d, folder.Url + "/" + name));
            }
            return list;
        }

        public int Count { get { return Items().Count; } }

        public IEnumerator GetEnumerator() { return Items().GetEnumerator(); }

        /// <summary>Creates the folder (a leaf name here, or a URL of the web); its parent must exist.
        /// An existing folder is returned as it is.</summary>
        public SPFolder Add(string strUrl)
        {
            string rel = folder.Resolve(strUrl);
            SPWeb.Located at = rel == null ? null : folder.Web.LocateNew(rel);
            if (at == null)
                throw new ArgumentException("Cannot create the folder '" + strUrl + "': its parent folder does not exist in a library of " + folder.Web.Url + ".");
            if (File.Exists(at.Path))
                throw new IOException("A file named '" + at.Url + "' already exists.");
            lock (Store.Sync) Directory.CreateDirectory(at.Path);
            return new SPFolder(folder.Web, at.ListDir, at.Path, at.Url);
        }
    }
}
