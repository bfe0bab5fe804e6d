// Stand-in for the SharePoint server object model: a list of a web (a folder holding _list.txt,
// with its custom columns in _fields.txt).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using Microsoft.SharePoint.Farm;

namespace Microsoft.SharePoint
{
    /// <summary>A list; SPDocumentLibrary and SPPictureLibrary are made for libraries.</summary>
    public class SPList
    {
        internal readonly SPWeb Web;
        internal readonly string Dir;

        internal SPList(SPWeb web, string dir)
        {
            Web = web;
            Dir = dir;
        }

        /// <summary>
        /// The object of the right class: "kind=picture|document|list" in _list.txt, or by template
        /// (109 picture library; 101, the catalogs 111/113/114 and 212 document libraries).
        /// </summary>
        internal static SPList Create(SPWeb web, string dir)
        {
            Sidecar s = Sidecar.Load(Path.Combine(dir, Store.ListFile));
            string kind = (s.Get("kind") ?? "").Trim().ToLowerInvariant();
            int template = TemplateOf(s);
            if (kind == "picture" || (kind.Length == 0 && template == (int)SPListTemplateType.PictureLibrary))
                return new SPPictureLibrary(web, dir);
            if (kind == "document" || (kind.Length == 0 && (template == 101 || template == 111 || template == 113 || template == 114 || template == 212)))
                return new SPDocumentLibrary(web, dir);
            return new SPList(web, dir);
        }

        private static int TemplateOf(Sidecar s)
        {
            string t = (s.Get("template") ?? "101").Trim();
            SPListTemplateType named;
            int n;
            if (int.TryParse(t, out n)) return n;
            if (Enum.TryParse(t, true, out named)) return (int)named;
            return 101;
        }

        private Sidecar Settings { get { return Sidecar.Load(Path.Combine(Dir, Store.ListFile)); } }

        internal Guid ID { get { return Settings.GetGuid("id", "list:" + Web.VirtualServer.Port + Web.ServerRelativeUrl + "/" + Path.GetFileName(Dir)); } }

        public string Title { get { return Settings.Get("title", Path.GetFileName(Dir)); } }

        public SPListTemplateType BaseTemplate { get { return (SPListTemplateType)TemplateOf(Settings); } }

        public bool EnableVersioning { get { return Settings.GetBool("versioning", false); } }

        public SPWeb ParentWeb { get { return Web; } }

        public SPFolder RootFolder { get { return new SPFolder(Web, Dir, Dir, Path.GetFileName(Dir)); } }

        public SPFieldCollection Fields { get { return new SPFieldCollection(this); } }

        /// <summary>
        /// The files and folders the query selects: those of the root folder, or with
        /// Scope='RecursiveAll' of every folder; a &lt;BeginsWith&gt; on FileRef keeps those whose
        /// web-relative or server-relative URL starts with the value.
        /// </summary>
        public SPListItemCollection GetItems(SPQuery query)
        {
            bool recursive = query != null && query.ViewAttributes != null
                && Regex.IsMatch(query.ViewAttributes, @"Scope\s*=\s*['""]?Recursive(All)?", RegexOptions.IgnoreCase);
            bool withFolders = query != null && query.ViewAttributes != null
                && Regex.IsMatch(query.ViewAttributes, @"Scope\s*=\s*['""]?RecursiveAll", RegexOptions.IgnoreCase);
            string prefix = null;
            if (query != null && query.Query != null)
            {
                Match m = Regex.Match(query.Query, @"<BeginsWith>\s*<FieldRef\s+Name\s*=\s*['""]FileRef['""]\s*/?>(?:\s*</FieldRef>)?\s*<Value[^>]*>(.*?)</Value>", RegexOptions.IgnoreCase | RegexOptions.Singleline);
                if (m.Success) prefix = System.Net.WebUtility.HtmlDecode(m.Groups[1].Value);
            }
            var items = new List<SPListItem>();
            Collect(Dir, Path.GetFileName(Dir), recursive, withFolders || !recursive, prefix, items);
            return new SPListItemCollection(items);
        }

        private void Collect(string dir, string url, bool recursive, bool withFolders, string prefix, List<SPListItem> items)
        {
            foreach (string f in Store.ContentFiles(dir))
            {
                string u = url + "/" + Path.GetFileName(f);
                if (Matches(u, prefix)) items.Add(new SPListItem(new SPFile(Web, Dir, f, u)));
            }
            foreach (string d in Store.ContentFolders(dir))
            {
                string u = url + "/" + Path.GetFileName(d);
                if (dir == Dir && Path.GetFileName(d).Equals("Forms", StringComparison.OrdinalIgnoreCase)) continue;
                if (withFolders && Matches(u, prefix)) items.Add(new SPListItem(new SPFolder(Web, Dir, d, u)));
                if (recursive) Collect(d, u, true, withFolders, prefix, items);
            }
        }

        private bool Matches(string webRelativeUrl, string prefix)
        {
            if (prefix == null) return true;
            string serverRelative = (Web.ServerRelativeUrl.TrimEnd('/') + "/" + webRelativeUrl).TrimStart('/');
            return webRelativeUrl.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)
                || serverRelative.StartsWith(prefix.TrimStart('/'), StringComparison.OrdinalIgnoreCase);
        }
    }

    /// <summary>A document library.</summary>
    public class SPDocumentLibrary : SPList
    {
        internal SPDocumentLibrary(SPWeb web, string dir) : base(web, dir) { }
    }

    /// <summary>A picture library.</summary>
    public class SPPictureLibrary : SPDocumentLibrary
    {
        internal SPPictureLibrary(SPWeb web, string dir) : base(web, dir) { }
    }

    /// <summary>A query of a list: only the two strings the program sets.</summary>
    public class SPQuery
    {
        public string ViewAttributes { get; set; }
        public string Query { get; set; }
    }

    /// <summary>The items a query returned.</summary>
    public class SPListItemCollection
    {
        private readonly List<SPListItem> items;

        internal SPListItemCollection(List<SPListItem> items) { this.items = items; }

        public int Count { get { return items.Count; } }
    }

    /// <summary>A view of a list: the program only declares a variable of this type.</summary>
    public class SPView
    {
        internal SPView() { }
    }
}
