// Stand-in for the SharePoint server object model: the small "key=value" text files that keep the
// farm's metadata beside its folders and files (format in README.md).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace Microsoft.SharePoint.Farm
{
    /// <summary>One sidecar file: ordered "key=value" lines, keys compared without case.</summary>
    internal sealed class Sidecar
    {
        private readonly List<KeyValuePair<string, string>> entries = new List<KeyValuePair<string, string>>();

        public string Path { get; private set; }

        private Sidecar(string path) { Path = path; }

        public static bool Exists(string path) { return File.Exists(path); }

        /// <summary>Reads the file; a missing file gives an empty sidecar that Save creates.</summary>
        public static Sidecar Load(string path)
        {
            var s = new Sidecar(path);
            if (File.Exists(path))
            {
                foreach (string raw in File.ReadAllLines(path, Encoding.UTF8))
                {
                    string line = raw.TrimEnd('\r');
                    if (line.Trim().Length == 0 || line.TrimStart().StartsWith("#")) continue;
                    int eq = line.IndexOf('=');
                    if (eq <= 0) continue;
                    s.Set(line.Substring(0, eq).Trim(), Unescape(line.Substring(eq + 1)));
                }
            }
            return s;
        }

        public IEnumerable<KeyValuePair<string, string>> Entries { get { return entries; } }

        public string Get(string key, string fallback = null)
        {
            foreach (var e in entries)
                if (string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase)) return e.Value;
            return fallback;
        }

        public void Set(string key, string value)
        {
            for (int i = 0; i < entries.Count; i++)
            {
                if (string.Equals(entries[i].Key, key, StringComparison.OrdinalIgnoreCase))
                {
                    if (value == null) entries.RemoveAt(i);
                    else entries[i] = new KeyValuePair<string, string>(entries[i].Key, value);
                    return;
                }
            }
            if (value != null) entries.Add(new KeyValuePair<string, string>(key, value));
        }

        public bool GetBool(string key, bool fallback)
        {
            string v = Get(key);
            return v == null ? fallback : Values.ParseBool(v);
        }

        public int GetInt(string key, int fallback)
        {
            int n;
            return int.TryParse(Get(key), NumberStyles.Integer, CultureInfo.InvariantCulture, out n) ? n : fallback;
        }

        public DateTime? GetDate(string key)
        {
            return Values.ParseDate(Get(key));
        }

        public void SetDate(string key, DateTime value) { Set(key, Values.FormatDate(value)); }

        public Guid GetGuid(string key, string seed)
        {
            Guid g;
            string v = Get(key);
            return v != null && Guid.TryParse(v.Trim(), out g) ? g : Values.GuidFrom(seed);
        }

        public void Save()
        {
            Directory.CreateDirectory(System.IO.Path.GetDirectoryName(Path));
            var sb = new StringBuilder();
            foreach (var e in entries) sb.Append(e.Key).Append('=').Append(Escape(e.Value)).Append('\n');
            File.WriteAllText(Path, sb.ToString(), new UTF8Encoding(false));
        }

        /// <summary>Only "%", carriage return and line feed are escaped (%25, %0D, %0A), so logins
        /// such as DEMO\alice stay as typed.</summary>
        private static string Escape(string v)
        {
            return v.Replace("%", "%25").Replace("\r", "%0D").Replace("\n", "%0A");
        }

        private static string Unescape(string v)
        {
            if (v.IndexOf('%') < 0) return v;
            return v.Replace("%0A", "\n").Replace("%0a", "\n").Replace("%0D", "\r").Replace("%0d", "\r").Replace("%25", "%");
        }
    }

    /// <summary>Conversions between sidecar text and typed values.</summary>
    internal static class Values
    {
        private const string DateFormat = "yyyy-MM-dd'T'HH:mm:ss'Z'";

        public static bool ParseBool(string v)
        {
            v = (v ?? "").Trim();
            return v == "1" || v.Equals("true", StringComparison.OrdinalIgnoreCase) || v.Equals("yes", StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>UTC for every kind: Local is converted, Unspecified is taken as UTC.</summary>
        public static DateTime ToUtc(DateTime d)
        {
            if (d.Kind == DateTimeKind.Local) return d.ToUniversalTime();
            return DateTime.SpecifyKind(d, DateTimeKind.Utc);
        }

        public static string FormatDate(DateTime d)
        {
            return ToUtc(d).ToString(DateFormat, CultureInfo.InvariantCulture);
        }

        /// <summary>Reads ISO "2024-01-31T09:30:00Z", the RPC form "31 Jan 2024 09:30:00 -0000" or any
        /// date the current or invariant culture reads (taken as UTC).</summary>
        public static DateTime? ParseDate(string v)
        {
            if (string.IsNullOrEmpty(v) || v.Trim().Length == 0) return null;
            v = v.Trim();
            DateTime d;
            var utc = DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal;
            if (DateTime.TryParseExact(v, new[] { DateFormat, "yyyy-MM-dd'T'HH:mm:ss", "yyyy-MM-dd" }, CultureInfo.InvariantCulture, utc, out d))
                return DateTime.SpecifyKind(d, DateTimeKind.Utc);
            if (v.EndsWith(" -0000") && DateTime.TryParseExact(v.Substring(0, v.Length - 6), "dd MMM yyyy HH:mm:ss", CultureInfo.InvariantCulture, utc, out d))
                return DateTime.SpecifyKind(d, DateTimeKind.Utc);
            if (DateTime.TryParse(v, CultureInfo.CurrentCulture, utc, out d) || DateTime.TryParse(v, CultureInfo.InvariantCulture, utc, out d))
                return DateTime.SpecifyKind(d, DateTimeKind.Utc);
            return null;
        }

        /// <summary>A fixed Guid for an object whose sidecar names none, made from its place in the farm.</summary>
        public static Guid GuidFrom(string seed)
        {
            // Real SharePoint ids are generated when an object is created and then stored. Here
            // the id is an MD5 hash of the lower-cased seed, so the same place in the farm gives
            // the same Guid on every run, and seeds differing only in case share one.
            using (var md5 = System.Security.Cryptography.MD5.Create())
                return new Guid(md5.ComputeHash(Encoding.UTF8.GetBytes(seed.ToLowerInvariant())));
        }

        /// <summary>The typed value of a field's stored text, or null when it is empty.</summary>
        public static object Typed(SPFieldType type, string text)
        {
            if (text == null || text.Length == 0) return null;
            switch (type)
            {
                case SPFieldType.Integer:
                case SPFieldType.Counter:
                    int i;
                    return int.TryParse(text.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out i) ? (object)i : text;
                case SPFieldType.Number:
                case SPFieldType.Currency:
                    double n;
                    return double.TryParse(text.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out n) ? (object)n : text;
                case SPFieldType.Boolean:
                    return ParseBool(text);
                case SPFieldType.DateTime:
                    DateTime? d = ParseDate(text);
                    return d.HasValue ? (object)d.Value : text;
                default:
                    return text;
            }
        }

        /// <summary>The text a typed value is stored as.</summary>
        public static string Text(SPFieldType type, string value)
        {
            if (value == null) return null;
            switch (type)
            {
                case SPFieldType.DateTime:
                    DateTime? d = ParseDate(value);
                    return d.HasValue ? FormatDate(d.Value) : value;
                case SPFieldType.Boolean:
                    return ParseBool(value) ? "True" : "False";
                case SPFieldType.Number:
                case SPFieldType.Currency:
                    double n;
                    if (double.TryParse(value, NumberStyles.Float, CultureInfo.InvariantCulture, out n)
                        || double.TryParse(value, NumberStyles.Float, CultureInfo.CurrentCulture, out n))
                        return n.ToString("R", CultureInfo.InvariantCulture);
                    return value;
                default:
                    return value;
            }
        }
    }
}
