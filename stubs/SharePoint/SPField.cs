// Stand-in for the SharePoint server object model: the columns of a list (built-in ones made here,
// custom ones from the list's _fields.txt) and a list item's values.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Text;
using Microsoft.SharePoint.Farm;

namespace Microsoft.SharePoint
{
    /// <summary>A column. Choices and Update serve the choice columns (the program calls them late-bound).</summary>
    public class SPField
    {
        private readonly SPList list;
        private readonly StringCollection choices = new StringCollection();

        internal SPField(SPList list, string internalName, string title, SPFieldType type,
            bool builtIn, bool hidden, bool reorderable, IEnumerable<string> choices)
        {
            this.list = list;
            InternalName = internalName;
            Title = title;
            Type = type;
            BuiltIn = builtIn;
            Hidden = hidden;
            Reorderable = reorderable;
            FromBaseType = builtIn && !reorderable;
            if (choices != null) foreach (string c in choices) this.choices.Add(c);
        }

        internal bool BuiltIn { get; private set; }

        public string Title { get; private set; }

        public string InternalName { get; private set; }

        public SPFieldType Type { get; private set; }

        public bool Hidden { get; private set; }

        public bool Reorderable { get; private set; }

        public bool FromBaseType { get; private set; }

        public StringCollection Choices { get { return choices; } }

        /// <summary>Writes the column (with its choices) back to the list's _fields.txt.</summary>
        public void Update()
        {
            if (BuiltIn) return;
            lock (Store.Sync)
            {
                string path = Path.Combine(list.Dir, Store.FieldsFile);
                var lines = File.Exists(path) ? File.ReadAllLines(path).ToList() : new List<string>();
                string line = InternalName + "|" + Title + "|" + Type + (choices.Count > 0 ? "|" + string.Join("|", choices.Cast<string>()) : "");
                int at = lines.FindIndex(l => SPFieldCollection.ParseLine(l) != null
                    && SPFieldCollection.ParseLine(l)[0].Equals(InternalName, StringComparison.OrdinalIgnoreCase));
                if (at >= 0) lines[at] = line; else lines.Add(line);
                File.WriteAllText(path, string.Join("\n", lines) + "\n", new UTF8Encoding(false));
            }
        }
    }

    /// <summary>The columns of a list: the built-in document columns, then the custom ones.</summary>
    public class SPFieldCollection : IEnumerable
    {
        private readonly SPList list;
        private readonly List<SPField> fields = new List<SPField>();

        internal SPFieldCollection(SPList list)
        {
            this.list = list;
            // internal name, title, type, hidden, reorderable (Title and Description are edited by users)
            Builtin("ID", "ID", SPFieldType.Counter, false, false);
            Builtin("FileLeafRef", "Name", SPFieldType.File, false, false);
            Builtin("Title", "Title", SPFieldType.Text, false, true);
            if (list is SPPictureLibrary) Builtin("Description", "Description", SPFieldType.Note, false, true);
            Builtin("Created", "Created", SPFieldType.DateTime, false, false);
            Builtin("Author", "Created By", SPFieldType.User, false, false);
            Builtin("Modified", "Modified", SPFieldType.DateTime, false, false);
            Builtin("Editor", "Modified By", SPFieldType.User, false, false);
            Builtin("FileSizeDisplay", "File Size", SPFieldType.Computed, false, false);
            Builtin("CheckedOutTitle", "Checked Out To", SPFieldType.Computed, false, false);
            Builtin("_CheckinComment", "Check In Comment", SPFieldType.Lookup, false, false);
            Builtin("_UIVersionString", "Version", SPFieldType.Text, false, false);
            Builtin("FileRef", "URL Path", SPFieldType.Lookup, true, false);
            Builtin("FileDirRef", "Path", SPFieldType.Lookup, true, false);
            string path = Path.Combine(list.Dir, Store.FieldsFile);
            if (File.Exists(path))
            {
                foreach (string line in File.ReadAllLines(path))
                {
                    string[] parts = ParseLine(line);
                    if (parts == null) continue;
                    SPFieldType type;
                    int n;
                    if (int.TryParse(parts[2], out n)) type = (SPFieldType)n;
                    else if (!Enum.TryParse(parts[2], true, out type)) type = SPFieldType.Text;
                    SPField existing = fields.FirstOrDefault(f => f.InternalName.Equals(parts[0], StringComparison.OrdinalIgnoreCase));
                    if (existing != null) fields.Remove(existing);
                    fields.Add(new SPField(list, parts[0], parts[1].Length > 0 ? parts[1] : parts[0], type, false, false, true, parts.Skip(3)));
                }
            }
        }

        private void Builtin(string internalName, string title, SPFieldType type, bool hidden, bool reorderable)
        {
            fields.Add(new SPField(list, internalName, title, type, true, hidden, reorderable, null));
        }

        /// <summary>"InternalName|Title|Type|choice|choice..." split, or null for a blank or comment line.</summary>
        internal static string[] ParseLine(string line)
        {
            line = (line ?? "").Trim();
            if (line.Length == 0 || line.StartsWith("#")) return null;
            string[] parts = line.Split('|').Select(p => p.Trim()).ToArray();
            if (parts[0].Length == 0) return null;
            if (parts.Length < 3) parts = parts.Concat(new[] { "", "Text" }).Take(3).ToArray();
            return parts;
        }

        public IEnumerator GetEnumerator() { return fields.GetEnumerator(); }

        /// <summary>The column with this internal name (exact case first); throws when there is none.</summary>
        public SPField GetFieldByInternalName(string strName)
        {
            SPField f = fields.FirstOrDefault(x => x.InternalName == strName)
                ?? fields.FirstOrDefault(x => x.InternalName.Equals(strName, StringComparison.OrdinalIgnoreCase));
            if (f == null) throw new ArgumentException("The list '" + list.Title + "' has no column with the internal name '" + strName + "'.");
            return f;
        }

        /// <summary>By internal name, then by title; null when there is none.</summary>
        internal SPField Find(string name)
        {
            return fields.FirstOrDefault(x => x.InternalName == name)
                ?? fields.FirstOrDefault(x => x.InternalName.Equals(name, StringComparison.OrdinalIgnoreCase))
                ?? fields.FirstOrDefault(x => x.Title.Equals(name, StringComparison.OrdinalIgnoreCase))
                ?? fields.FirstOrDefault(x => DecodeName(x.InternalName).Equals(DecodeName(name), StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>"My_x0020_Column" read as "My Column".</summary>
        internal static string DecodeName(string name)
        {
            return System.Text.RegularExpressions.Regex.Replace(name ?? "", "_x([0-9A-Fa-f]{4})_",
                m => ((char)Convert.ToInt32(m.Groups[1].Value, 16)).ToString());
        }

        internal IEnumerable<SPField> Custom { get { return fields.Where(f => !f.BuiltIn); } }

        /// <summary>Adds the stored field values (typed) and extra properties of a sidecar to a property bag.</summary>
        internal static void AddFieldProperties(SPList list, Sidecar meta, Hashtable bag)
        {
            SPFieldCollection fields = list.Fields;
            foreach (var e in meta.Entries)
            {
                if (e.Key.StartsWith(FileRecord.FieldPrefix, StringComparison.OrdinalIgnoreCase))
                {
                    string name = e.Key.Substring(FileRecord.FieldPrefix.Length);
                    SPField f = fields.Find(name);
                    object value = f == null ? e.Value : Values.Typed(f.Type, e.Value);
                    if (value == null) continue;
                    if (name.Equals("Title", StringComparison.OrdinalIgnoreCase)) bag["vti_title"] = value;
                    else if (name.Equals("Description", StringComparison.OrdinalIgnoreCase)) bag["SPDescription"] = value;
                    else bag[f != null ? f.InternalName : name] = value;
                }
                else if (e.Key.StartsWith(FileRecord.PropertyPrefix, StringComparison.OrdinalIgnoreCase))
                {
                    bag[e.Key.Substring(FileRecord.PropertyPrefix.Length)] = e.Value;
                }
            }
        }
    }

    /// <summary>The list item of a document (or, in a query result, of a folder).</summary>
    public class SPListItem
    {
        private readonly SPFile file;
        private readonly SPFolder folder;

        internal SPListItem(SPFile file) { this.file = file; }

        internal SPListItem(SPFolder folder) { this.folder = folder; }

        /// <summary>The value of a column named by internal name or title; throws for an unknown column.</summary>
        public object this[string fieldName]
        {
            get
            {
                SPList list = SPList.Create(file != null ? file.Web : folder.ParentWeb, file != null ? file.ListDir : folder.ListDir);
                SPField f = list.Fields.Find(fieldName);
                if (f == null) throw new ArgumentException("The list '" + list.Title + "' has no column '" + fieldName + "'.");
                if (file == null)
                {
                    if (f.InternalName == "FileLeafRef") return folder.Name;
                    if (f.InternalName == "FileRef") return folder.ServerRelativeUrl.TrimStart('/');
                    // For a folder's item, only the name and URL path columns have values here and
                    // every other column gives null, while a real SharePoint folder item also has
                    // values such as its ID and its created and modified times.
                    return null;
                }
                Sidecar m = file.Record.Meta();
                switch (f.InternalName)
                {
                    case "ID": return m.GetInt("id", 0);
                    case "FileLeafRef": return file.Name;
                    case "Created": return file.TimeCreated;
                    case "Modified": return file.TimeLastModified;
                    case "Author": return Store.Login(m.Get("author"));
                    case "Editor": return Store.Login(m.Get("modifiedby"));
                    case "FileSizeDisplay": return (int)file.Length;
                    case "CheckedOutTitle":
                        string by = m.Get("checkedoutby");
                        return string.IsNullOrEmpty(by) ? null : Store.Login(by);
                    case "_CheckinComment": return m.Get("comment", "");
                    case "_UIVersionString": return m.GetInt("uiversion", 1).ToString(System.Globalization.CultureInfo.InvariantCulture);
                    case "FileRef": return file.ServerRelativeUrl.TrimStart('/');
                    case "FileDirRef":
                        string r = file.ServerRelativeUrl.TrimStart('/');
                        return r.Substring(0, Math.Max(0, r.LastIndexOf('/')));
                    default:
                        return Values.Typed(f.Type, m.Get(FileRecord.FieldPrefix + f.InternalName));
                }
            }
        }
    }
}
