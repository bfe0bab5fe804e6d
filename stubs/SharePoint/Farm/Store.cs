// Stand-in for the SharePoint server object model: where the farm lives on disk and how URLs map
// onto its folders (layout in README.md).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Microsoft.SharePoint.Administration;

namespace Microsoft.SharePoint.Farm
{
    /// <summary>The farm folder named by XPLICA_SHAREPOINT_FARM.</summary>
    internal static class Store
    {
        public const string EnvironmentVariable = "XPLICA_SHAREPOINT_FARM";
        public const string MetaFolder = ".sp";
        public const string VirtualServerFile = "_vs.txt";
        public const string SiteFile = "_site.txt";
        public const string WebFile = "_web.txt";
        public const string ListFile = "_list.txt";
        public const string FieldsFile = "_fields.txt";
        public const string CurrentUserToken = "%CURRENTUSER%";

        /// <summary>Every write to the farm, from the object model or the RPC listener, holds this.</summary>
        public static readonly object Sync = new object();

        public static string Root
        {
            get
            {
                string root = Environment.GetEnvironmentVariable(EnvironmentVariable);
                if (string.IsNullOrEmpty(root))
                    throw new InvalidOperationException("No SharePoint farm: the environment variable " + EnvironmentVariable + " is not set.");
                if (!Directory.Exists(root))
                    throw new DirectoryNotFoundException("No SharePoint farm at '" + root + "' (" + EnvironmentVariable + ").");
                return Path.GetFullPath(root);
            }
        }

        public static Sidecar FarmSettings { get { return Sidecar.Load(Path.Combine(Root, "farm.txt")); } }

        /// <summary>The login of the account this process runs under, DOMAIN\user.</summary>
        public static string CurrentLogin
        {
            get { return Environment.UserDomainName + "\\" + Environment.UserName; }
        }

        /// <summary>A login as stored, with the current-user token replaced.</summary>
        public static string Login(string stored)
        {
            if (stored == null) return null;
            stored = stored.Trim();
            return string.Equals(stored, CurrentUserToken, StringComparison.OrdinalIgnoreCase) ? CurrentLogin : stored;
        }

        /// <summary>The farm's users (users.txt, one login a line, "|display name" optional) and the current user.</summary>
        public static List<string> Users()
        {
            var list = new List<string>();
            string path = Path.Combine(Root, "users.txt");
            if (File.Exists(path))
            {
                foreach (string raw in File.ReadAllLines(path))
                {
                    string line = raw.Trim();
                    if (line.Length == 0 || line.StartsWith("#")) continue;
                    int bar = line.IndexOf('|');
                    string login = Login(bar >= 0 ? line.Substring(0, bar) : line);
                    if (login.Length > 0 && !list.Contains(login, StringComparer.OrdinalIgnoreCase)) list.Add(login);
                }
            }
            if (!list.Contains(CurrentLogin, StringComparer.OrdinalIgnoreCase)) list.Add(CurrentLogin);
            return list;
        }

        /// <summary>The stored login matching this one, or null when the farm has no such user.</summary>
        public static string FindUser(string login)
        {
            if (login == null) return null;
            login = Login(login);
            return Users().FirstOrDefault(u => string.Equals(u, login, StringComparison.OrdinalIgnoreCase));
        }

        // ---- virtual servers -------------------------------------------------------------------

        /// <summary>Each folder of the farm named by a port number is a virtual server at http://localhost:port/.</summary>
        public static List<VirtualServerInfo> VirtualServers()
        {
            var list = new List<VirtualServerInfo>();
            foreach (string dir in Directory.GetDirectories(Root).OrderBy(d => d, StringComparer.OrdinalIgnoreCase))
            {
                int port;
                if (int.TryParse(Path.GetFileName(dir), NumberStyles.None, CultureInfo.InvariantCulture, out port) && port > 0 && port < 65536)
                    list.Add(new VirtualServerInfo(dir, port));
            }
            return list;
        }

        public static bool IsLocalHost(string host)
        {
            host = (host ?? "").Trim('[', ']');
            return host.Equals("localhost", StringComparison.OrdinalIgnoreCase)
                || host == "127.0.0.1" || host == "::1"
                || host.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase);
        }

        public static VirtualServerInfo FindVirtualServer(Uri url)
        {
            if (url == null || !url.IsAbsoluteUri || !IsLocalHost(url.Host)) return null;
            return VirtualServers().FirstOrDefault(v => v.Port == url.Port);
        }

        /// <summary>The child folder with this name, matched without case; sidecar folders never match.</summary>
        public static string Child(string dir, string name)
        {
            if (dir == null || !Directory.Exists(dir) || name.Length == 0 || name == "." || name == ".." || name == MetaFolder) return null;
            string exact = Path.Combine(dir, name);
            if (Directory.Exists(exact)) return exact;
            foreach (string d in Directory.GetDirectories(dir))
                if (string.Equals(Path.GetFileName(d), name, StringComparison.OrdinalIgnoreCase)) return d;
            return null;
        }

        public static string ChildFile(string dir, string name)
        {
            if (dir == null || !Directory.Exists(dir) || name.Length == 0) return null;
            foreach (string f in Directory.GetFiles(dir))
                if (string.Equals(Path.GetFileName(f), name, StringComparison.OrdinalIgnoreCase)) return f;
            return null;
        }

        public static bool IsWeb(string dir) { return File.Exists(Path.Combine(dir, WebFile)); }
        public static bool IsSite(string dir) { return File.Exists(Path.Combine(dir, SiteFile)); }
        public static bool IsList(string dir) { return File.Exists(Path.Combine(dir, ListFile)); }

        /// <summary>Splits a URL path into its unescaped segments.</summary>
        public static string[] Segments(string path)
        {
            return (path ?? "").Replace('\\', '/').Split(new[] { '/' }, StringSplitOptions.RemoveEmptyEntries);
        }

        /// <summary>
        /// The site collection and the deepest web whose folders hold the given path of a virtual
        /// server; null when no web holds it.
        /// </summary>
        public static WebLocation FindWeb(VirtualServerInfo vs, string serverRelativePath)
        {
            string dir = vs.Dir;
            string webDir = IsWeb(dir) ? dir : null;
            string siteDir = IsSite(dir) && webDir != null ? dir : null;
            foreach (string seg in Segments(serverRelativePath))
            {
                string child = Child(dir, seg);
                if (child == null || IsList(child)) break;
                dir = child;
                if (IsWeb(child)) webDir = child;
                if (IsSite(child) && IsWeb(child)) siteDir = child;
            }
            if (webDir == null || siteDir == null) return null;
            return new WebLocation(vs, siteDir, webDir);
        }

        /// <summary>The server-relative URL of a folder of a virtual server, with its stored casing.</summary>
        public static string ServerRelative(VirtualServerInfo vs, string dir)
        {
            string rel = dir.Length > vs.Dir.Length ? dir.Substring(vs.Dir.Length).Replace('\\', '/').Trim('/') : "";
            return "/" + rel;
        }

        // ---- files -----------------------------------------------------------------------------

        public static bool IsContentFile(string path)
        {
            string name = Path.GetFileName(path);
            string dir = Path.GetDirectoryName(path);
            if (IsList(dir) && (name.Equals(ListFile, StringComparison.OrdinalIgnoreCase) || name.Equals(FieldsFile, StringComparison.OrdinalIgnoreCase)))
                return false;
            return true;
        }

        public static IEnumerable<string> ContentFiles(string dir)
        {
            if (dir == null || !Directory.Exists(dir)) return new string[0];
            return Directory.GetFiles(dir).Where(IsContentFile).OrderBy(f => Path.GetFileName(f), StringComparer.OrdinalIgnoreCase);
        }

        public static IEnumerable<string> ContentFolders(string dir)
        {
            if (dir == null || !Directory.Exists(dir)) return new string[0];
            return Directory.GetDirectories(dir).Where(d => Path.GetFileName(d) != MetaFolder)
                .OrderBy(d => Path.GetFileName(d), StringComparer.OrdinalIgnoreCase);
        }

        /// <summary>The list folder that holds this folder or file, or null.</summary>
        public static string ListDirOf(string path)
        {
            string dir = Directory.Exists(path) ? path : Path.GetDirectoryName(path);
            while (dir != null)
            {
                if (IsList(dir)) return dir;
                if (IsWeb(dir)) return null;
                dir = Path.GetDirectoryName(dir);
            }
            return null;
        }
    }

    internal sealed class VirtualServerInfo
    {
        public readonly string Dir;
        public readonly int Port;

        public VirtualServerInfo(string dir, int port) { Dir = dir; Port = port; }

        private Sidecar Settings { get { return Sidecar.Load(Path.Combine(Dir, Store.VirtualServerFile)); } }

        /// <summary>
        /// Every virtual server here has an http URL on localhost and its folder's port, while a
        /// real SharePoint virtual server can also be reached through other host names or over
        /// https.
        /// </summary>
        public Uri Url { get { return new Uri("http://localhost:" + Port.ToString(CultureInfo.InvariantCulture) + "/"); } }

        public Guid Id { get { return Settings.GetGuid("id", "vs:" + Port); } }

        /// <summary>The state named in _vs.txt; without one, Ready when a site collection exists, else NeedExtend.</summary>
        public SPVirtualServerState State
        {
            get
            {
                string s = Settings.Get("state");
                SPVirtualServerState state;
                if (s != null && Enum.TryParse(s.Trim(), true, out state)) return state;
                bool extended = Store.IsSite(Dir) || Directory.GetDirectories(Dir).Any(d => Store.IsSite(d)
                    || (Path.GetFileName(d) != Store.MetaFolder && Directory.GetDirectories(d).Any(Store.IsSite)));
                return extended ? SPVirtualServerState.Ready : SPVirtualServerState.NeedExtend;
            }
        }
    }

    internal sealed class WebLocation
    {
        public readonly VirtualServerInfo VirtualServer;
        public readonly string SiteDir;
        public readonly string WebDir;

        public WebLocation(VirtualServerInfo vs, string siteDir, string webDir)
        {
            VirtualServer = vs; SiteDir = siteDir; WebDir = webDir;
        }
    }
}
