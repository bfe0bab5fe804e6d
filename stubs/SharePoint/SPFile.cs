// Stand-in for the SharePoint server object model: a document of a library (a plain file of the
// farm, its metadata in .sp/<name>.txt, its older versions in .sp/<name>.v<n>).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Microsoft.SharePoint.Farm;

namespace Microsoft.SharePoint
{
    /// <summary>A document; one that does not exist has Exists False and its other members throw.</summary>
    public class SPFile
    {
        /// <summary>Check-out state of a document.</summary>
        public enum SPCheckOutStatus
        {
            None = 0,
            ShortTerm = 1,
            LongTerm = 2
        }

        private readonly SPWeb web;
        internal readonly string ListDir;
        internal readonly FileRecord Record;
        private readonly string url;

        internal SPFile(SPWeb web, string listDir, string path, string url)
        {
            this.web = web;
            ListDir = listDir;
            Record = path == null ? null : new FileRecord(path);
            this.url = url;
        }

        /// <summary>Web-relative, no leading "/" (e.g. "Shared Documents/Reports/q1.txt").</summary>
        public string Url { get { return url; } }

        public string Name { get { return url.Substring(url.LastIndexOf('/') + 1); } }

        public string ServerRelativeUrl { get { return web.ServerRelativeUrl.TrimEnd('/') + "/" + url; } }

        public bool Exists { get { return Record != null && Record.Exists; } }

        private Sidecar Meta
        {
            get
            {
                if (!Exists) throw new FileNotFoundException("The file '" + url + "' does not exist.");
                return Record.Meta();
            }
        }

        internal SPList List { get { return SPList.Create(web, ListDir); } }

        internal SPWeb Web { get { return web; } }

        public long Length
        {
            get
            {
                if (!Exists) throw new FileNotFoundException("The file '" + url + "' does not exist.");
                return new FileInfo(Record.FilePath).Length;
            }
        }

        public SPFolder ParentFolder
        {
            get
            {
                int slash = url.LastIndexOf('/');
                return web.GetFolder(slash < 0 ? "" : url.Substring(0, slash));
            }
        }

        public int UIVersion { get { return Meta.GetInt("uiversion", 1); } }

        /// <summary>Throws when the stored login is not a user of the farm.</summary>
        public SPUser Author { get { return SPUser.Of(Meta.Get("author")); } }

        /// <summary>Throws when the stored login is not a user of the farm.</summary>
        public SPUser ModifiedBy { get { return SPUser.Of(Meta.Get("modifiedby")); } }

        /// <summary>UTC.</summary>
        public DateTime TimeCreated { get { return Meta.GetDate("created") ?? File.GetCreationTimeUtc(Record.FilePath); } }

        /// <summary>UTC.</summary>
        public DateTime TimeLastModified { get { return Meta.GetDate("modified") ?? File.GetLastWriteTimeUtc(Record.FilePath); } }

        public string CheckInComment { get { return Meta.Get("comment", ""); } }

        public SPCheckOutStatus CheckOutStatus
        {
            get { return string.IsNullOrEmpty(Meta.Get("checkedoutby")) ? SPCheckOutStatus.None : SPCheckOutStatus.LongTerm; }
        }

        /// <summary>The user who has the file checked out, or null.</summary>
        public SPUser CheckedOutBy
        {
            get
            {
                string login = Meta.Get("checkedoutby");
                return string.IsNullOrEmpty(login) ? null : new SPUser(Store.Login(login));
            }
        }

        public SPListItem Item
        {
            get
            {
                if (!Exists) throw new FileNotFoundException("The file '" + url + "' does not exist.");
                return new SPListItem(this);
            }
        }

        /// <summary>
        /// The property bag: vti_* values of the current version (times as UTC DateTime) and the
        /// list item's field values under their internal names.
        /// </summary>
        public Hashtable Properties
        {
            get
            {
                Sidecar m = Meta;
                var p = new Hashtable(StringComparer.OrdinalIgnoreCase);
                p["vti_sourcecontrolversion"] = "V" + m.GetInt("uiversion", 1);
                p["vti_timecreated"] = TimeCreated;
                p["vti_timelastmodified"] = TimeLastModified;
                p["vti_author"] = Store.Login(m.Get("author", ""));
                p["vti_modifiedby"] = Store.Login(m.Get("modifiedby", ""));
                p["vti_filesize"] = (int)Length;
                p["vti_sourcecontrolcheckincomment"] = m.Get("comment", "");
                string checkedOut = m.Get("checkedoutby");
                if (!string.IsNullOrEmpty(checkedOut)) p["vti_sourcecontrolcheckedoutby"] = Store.Login(checkedOut);
                SPFieldCollection.AddFieldProperties(List, m, p);
                return p;
            }
        }

        public SPFileVersionCollection Versions
        {
            get
            {
                if (!Exists) throw new FileNotFoundException("The file '" + url + "' does not exist.");
                return new SPFileVersionCollection(this);
            }
        }

        public byte[] OpenBinary()
        {
            if (!Exists) throw new FileNotFoundException("The file '" + url + "' does not exist.");
            return File.ReadAllBytes(Record.FilePath);
        }

        /// <summary>Ends the check-out and keeps the file as it is.</summary>
        public void UndoCheckOut()
        {
            if (CheckOutStatus == SPCheckOutStatus.None)
                throw new InvalidOperationException("The file '" + url + "' is not checked out.");
            Record.SetCheckedOutBy(null);
        }

        /// <summary>Ends the check-out as a new version by the current user with this comment.</summary>
        public void CheckIn(string comment)
        {
            if (CheckOutStatus == SPCheckOutStatus.None)
                throw new InvalidOperationException("The file '" + url + "' is not checked out.");
            lock (Store.Sync)
            {
                Sidecar m = Record.Meta();
                Record.WriteContent(File.ReadAllBytes(Record.FilePath), List.EnableVersioning,
                    m.Get("author"), TimeCreated, Store.CurrentLogin, DateTime.UtcNow, comment, null, null);
            }
        }
    }

    /// <summary>The documents of a folder.</summary>
    public class SPFileCollection : IEnumerable
    {
        private readonly SPFolder folder;

        internal SPFileCollection(SPFolder folder) { this.folder = folder; }

        private List<SPFile> Items()
        {
            if (!folder.Exists || folder.ListDir == null) return new List<SPFile>();
            return Store.ContentFiles(folder.Dir)
                .Select(f => new SPFile(folder.Web, folder.ListDir, f, folder.Url + "/" + Path.GetFileName(f))).ToList();
        }

        public int Count { get { return Items().Count; } }

        public IEnumerator GetEnumerator() { return Items().GetEnumerator(); }

        /// <summary>The document with this name in the folder (or this URL of the web); throws when missing.</summary>
        public SPFile this[string urlOfFile]
        {
            get
            {
                SPFile file = folder.Web.GetFile(folder.Resolve(urlOfFile) ?? urlOfFile);
                if (!file.Exists) throw new FileNotFoundException("The file '" + urlOfFile + "' does not exist in '" + folder.Url + "'.");
                return file;
            }
        }

        /// <summary>Deletes the document and its versions; throws when it is missing or checked out to another user.</summary>
        public void Delete(string urlOfFile)
        {
            SPFile file = this[urlOfFile];
            SPUser by = file.CheckedOutBy;
            if (by != null && !by.LoginName.Equals(Store.CurrentLogin, StringComparison.OrdinalIgnoreCase))
                throw new InvalidOperationException("The file '" + file.Url + "' is checked out to " + by.LoginName + ".");
            file.Record.Delete();
        }

        /// <summary>
        /// Creates a document at this URL (a leaf name in the folder, or a URL of the web) as
        /// version 1; throws when one exists already.
        /// </summary>
        public SPFile Add(string urlOfFile, byte[] file, SPUser createdBy, SPUser modifiedBy, DateTime timeCreated, DateTime timeLastModified)
        {
            string rel = folder.Resolve(urlOfFile);
            SPWeb.Located at = rel == null ? null : folder.Web.LocateNew(rel);
            if (at == null)
                throw new ArgumentException("Cannot add '" + urlOfFile + "': its folder does not exist in a library of " + folder.Web.Url + ".");
            lock (Store.Sync)
            {
                if (File.Exists(at.Path) || Directory.Exists(at.Path))
                    throw new IOException("A file or folder named '" + at.Url + "' already exists.");
                new FileRecord(at.Path).WriteContent(file, false,
                    createdBy != null ? createdBy.LoginName : Store.CurrentLogin, timeCreated,
                    modifiedBy != null ? modifiedBy.LoginName : Store.CurrentLogin, timeLastModified, "", null, null);
            }
            return new SPFile(folder.Web, at.ListDir, at.Path, at.Url);
        }
    }

    /// <summary>The older versions of a document, lowest first (the current one is not among them).</summary>
    public class SPFileVersionCollection : IEnumerable
    {
        private readonly SPFile file;

        internal SPFileVersionCollection(SPFile file) { this.file = file; }

        private List<SPFileVersion> Items()
        {
            return file.Record.VersionIds().Select(id => new SPFileVersion(file, id)).ToList();
        }

        public int Count { get { return Items().Count; } }

        public IEnumerator GetEnumerator() { return Items().GetEnumerator(); }
    }

    /// <summary>An older version of a document.</summary>
    public class SPFileVersion
    {
        private readonly SPFile file;
        private readonly int id;

        internal SPFileVersion(SPFile file, int id)
        {
            this.file = file;
            this.id = id;
        }

        private Sidecar Meta { get { return Sidecar.Load(file.Record.VersionMetaPath(id)); } }

        /// <summary>The version number (the UIVersion the document had then).</summary>
        public int ID { get { return id; } }

        public int Size { get { return (int)new FileInfo(file.Record.VersionPath(id)).Length; } }

        /// <summary>"_vti_history/&lt;ID&gt;/" followed by the document's web-relative URL.</summary>
        public string Url { get { return "_vti_history/" + id + "/" + file.Url; } }

        public SPFile File { get { return file; } }

        /// <summary>Throws when the stored login is not a user of the farm.</summary>
        public SPUser CreatedBy { get { return SPUser.Of(Meta.Get("createdby")); } }

        /// <summary>UTC.</summary>
        public DateTime Created { get { return Meta.GetDate("created") ?? System.IO.File.GetLastWriteTimeUtc(file.Record.VersionPath(id)); } }

        public string CheckInComment { get { return Meta.Get("comment", ""); } }

        public byte[] OpenBinary() { return System.IO.File.ReadAllBytes(file.Record.VersionPath(id)); }

        /// <summary>The property bag of this version, as SPFile.Properties.</summary>
        public Hashtable Properties
        {
            get
            {
                Sidecar m = Meta;
                var p = new Hashtable(StringComparer.OrdinalIgnoreCase);
                p["vti_sourcecontrolversion"] = "V" + id;
                p["vti_timecreated"] = file.TimeCreated;
                p["vti_timelastmodified"] = Created;
                p["vti_author"] = Store.Login(file.Record.Meta().Get("author", ""));
                p["vti_modifiedby"] = Store.Login(m.Get("createdby", ""));
                p["vti_filesize"] = Size;
                p["vti_sourcecontrolcheckincomment"] = m.Get("comment", "");
                SPFieldCollection.AddFieldProperties(file.List, m, p);
                return p;
            }
        }
    }
}
