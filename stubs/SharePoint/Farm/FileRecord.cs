// Stand-in for the SharePoint server object model: one document of the farm on disk, its sidecar,
// its version history and the writes that change them.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace Microsoft.SharePoint.Farm
{
    /// <summary>
    /// A document: its bytes in the library folder, its metadata in ".sp/&lt;name&gt;.txt" and each
    /// older version in ".sp/&lt;name&gt;.v&lt;n&gt;" (bytes) and ".sp/&lt;name&gt;.v&lt;n&gt;.txt" (metadata).
    /// </summary>
    internal sealed class FileRecord
    {
        public const string FieldPrefix = "field.";
        public const string PropertyPrefix = "prop.";

        public readonly string FilePath;

        public FileRecord(string path) { FilePath = path; }

        public string Name { get { return Path.GetFileName(FilePath); } }
        public string Dir { get { return Path.GetDirectoryName(FilePath); } }
        public string MetaDir { get { return Path.Combine(Dir, Store.MetaFolder); } }
        public string MetaPath { get { return Path.Combine(MetaDir, Name + ".txt"); } }
        public bool Exists { get { return File.Exists(FilePath); } }

        public string VersionPath(int id) { return Path.Combine(MetaDir, Name + ".v" + id.ToString(CultureInfo.InvariantCulture)); }
        public string VersionMetaPath(int id) { return VersionPath(id) + ".txt"; }

        /// <summary>The sidecar, with defaults for a file put in the folder by hand.</summary>
        public Sidecar Meta()
        {
            Sidecar m = Sidecar.Load(MetaPath);
            if (!Sidecar.Exists(MetaPath) && Exists)
            {
                DateTime written = File.GetLastWriteTimeUtc(FilePath);
                m.Set("uiversion", "1");
                m.Set("author", Store.CurrentLogin);
                m.SetDate("created", written);
                m.Set("modifiedby", Store.CurrentLogin);
                m.SetDate("modified", written);
            }
            return m;
        }

        public int UIVersion { get { return Meta().GetInt("uiversion", 1); } }

        /// <summary>The ids of the older versions, lowest first.</summary>
        public List<int> VersionIds()
        {
            var ids = new List<int>();
            if (!Directory.Exists(MetaDir)) return ids;
            string prefix = Name + ".v";
            foreach (string f in Directory.GetFiles(MetaDir))
            {
                string n = Path.GetFileName(f);
                int id;
                if (n.Length > prefix.Length && n.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)
                    && int.TryParse(n.Substring(prefix.Length), NumberStyles.None, CultureInfo.InvariantCulture, out id))
                    ids.Add(id);
            }
            ids.Sort();
            return ids;
        }

        /// <summary>Keeps the current content and metadata as the older version numbered by its UIVersion.</summary>
        private void KeepAsVersion(Sidecar current)
        {
            int id = current.GetInt("uiversion", 1);
            Directory.CreateDirectory(MetaDir);
            File.Copy(FilePath, VersionPath(id), true);
            Sidecar v = Sidecar.Load(VersionMetaPath(id));
            v.Set("created", current.Get("modified"));
            v.Set("createdby", current.Get("modifiedby"));
            v.Set("comment", current.Get("comment", ""));
            foreach (var e in current.Entries)
                if (e.Key.StartsWith(FieldPrefix, StringComparison.OrdinalIgnoreCase) || e.Key.StartsWith(PropertyPrefix, StringComparison.OrdinalIgnoreCase))
                    v.Set(e.Key, e.Value);
            v.Save();
        }

        /// <summary>A new item id from the list's "nextid" counter.</summary>
        private static int NextItemId(string listDir)
        {
            if (listDir == null) return 0;
            Sidecar list = Sidecar.Load(Path.Combine(listDir, Store.ListFile));
            int id = list.GetInt("nextid", 1);
            list.Set("nextid", (id + 1).ToString(CultureInfo.InvariantCulture));
            list.Save();
            return id;
        }

        /// <summary>
        /// Writes new content. A new document starts at version 1 with the given author and
        /// creation time; an existing one keeps them, and with versioning on its current content
        /// first becomes an older version. Either way the UIVersion goes up by one and the check-out
        /// ends. Field values given replace the stored ones; the others are kept.
        /// </summary>
        public int WriteContent(byte[] data, bool versioning, string author, DateTime created, string modifiedBy,
            DateTime modified, string comment, IDictionary<string, string> fields, IDictionary<string, string> properties)
        {
            lock (Store.Sync)
            {
                Sidecar m;
                int ui;
                if (Exists)
                {
                    m = Meta();
                    ui = m.GetInt("uiversion", 1);
                    if (versioning) KeepAsVersion(m);
                    ui++;
                }
                else
                {
                    Directory.CreateDirectory(Dir);
                    m = Sidecar.Load(MetaPath);
                    foreach (var e in m.Entries.ToList()) m.Set(e.Key, null);
                    ui = 1;
                    m.Set("id", NextItemId(Store.ListDirOf(FilePath)).ToString(CultureInfo.InvariantCulture));
                    m.Set("author", author);
                    m.SetDate("created", created);
                    foreach (int old in VersionIds()) { File.Delete(VersionPath(old)); File.Delete(VersionMetaPath(old)); }
                }
                File.WriteAllBytes(FilePath, data ?? new byte[0]);
                m.Set("uiversion", ui.ToString(CultureInfo.InvariantCulture));
                m.Set("modifiedby", modifiedBy);
                m.SetDate("modified", modified);
                m.Set("comment", comment ?? "");
                m.Set("checkedoutby", null);
                if (fields != null) foreach (var f in fields) m.Set(FieldPrefix + f.Key, f.Value);
                if (properties != null) foreach (var p in properties) m.Set(PropertyPrefix + p.Key, p.Value);
                m.Save();
                return ui;
            }
        }

        public void SetCheckedOutBy(string login)
        {
            lock (Store.Sync)
            {
                Sidecar m = Meta();
                m.Set("checkedoutby", login);
                m.Save();
            }
        }

        public void Delete()
        {
            lock (Store.Sync)
            {
                foreach (int id in VersionIds()) { File.Delete(VersionPath(id)); File.Delete(VersionMetaPath(id)); }
                if (File.Exists(MetaPath)) File.Delete(MetaPath);
                if (Exists) File.Delete(FilePath);
            }
        }
    }
}
