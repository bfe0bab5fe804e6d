// Stand-in for the SharePoint server object model: the two FrontPage RPC methods ("server version",
// "put document") that uploads post to <web>/_vti_bin/_vti_aut/author.dll, answered on a loopback
// HTTP listener per virtual server and stored into the same farm.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;

namespace Microsoft.SharePoint.Farm
{
    internal static class RpcListener
    {
        private const string AuthorDll = "/_vti_bin/_vti_aut/author.dll";
        private static readonly Dictionary<int, HttpListener> listeners = new Dictionary<int, HttpListener>();

        /// <summary>Starts the listener of this port once per process; a port that cannot be taken is left alone.</summary>
        public static void EnsureStarted(int port)
        {
            lock (listeners)
            {
                if (listeners.ContainsKey(port)) return;
                HttpListener listener = null;
                try
                {
                    listener = new HttpListener();
                    listener.Prefixes.Add("http://localhost:" + port + "/");
                    listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
                    listener.Start();
                    var thread = new Thread(() => Serve(listener)) { IsBackground = true, Name = "SharePoint RPC " + port };
                    thread.Start();
                }
                catch (Exception ex)
                {
                    System.Diagnostics.Trace.WriteLine("SharePoint stand-in: no RPC listener on port " + port + ": " + ex.Message);
                    try { if (listener != null) listener.Close(); } catch (Exception) { }
                    listener = null;
                }
                listeners[port] = listener;
            }
        }

        private static void Serve(HttpListener listener)
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); }
                catch (Exception) { return; }
                ThreadPool.QueueUserWorkItem(_ => Answer(ctx));
            }
        }

        private static void Answer(HttpListenerContext ctx)
        {
            int status = 200;
            string reply;
            try
            {
                byte[] body;
                using (var ms = new MemoryStream())
                {
                    ctx.Request.InputStream.CopyTo(ms);
                    body = ms.ToArray();
                }
                string path = Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath);
                if (!ctx.Request.HttpMethod.Equals("POST", StringComparison.OrdinalIgnoreCase)
                    || !path.EndsWith(AuthorDll, StringComparison.OrdinalIgnoreCase))
                {
                    status = 404;
                    reply = Error("", "Only POST to " + AuthorDll + " is served here.");
                }
                else
                {
                    reply = Handle(ctx.Request.Url.Port, path.Substring(0, path.Length - AuthorDll.Length), body);
                }
            }
            catch (Exception ex)
            {
                status = 500;
                reply = Error("", ex.Message);
            }
            try
            {
                byte[] bytes = Encoding.UTF8.GetBytes(reply);
                ctx.Response.StatusCode = status;
                // One request a connection, and no Content-Length (the reply goes chunked): Mono's
                // client frees a connection whose chunked reply was read to the end even when the
                // caller never closes the reply, as the uploader's version request does not.
                ctx.Response.KeepAlive = false;
                ctx.Response.ContentType = "application/x-vermeer-rpc";
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.OutputStream.Close();
            }
            catch (Exception) { }
        }

        /// <summary>The form data runs to the first line feed; the document's bytes follow it.</summary>
        internal static string Handle(int port, string webPath, byte[] body)
        {
            int lf = Array.IndexOf(body, (byte)'\n');
            string form = Encoding.ASCII.GetString(body, 0, lf < 0 ? body.Length : lf).TrimEnd('\r');
            byte[] content = lf < 0 ? new byte[0] : body.Skip(lf + 1).ToArray();
            Dictionary<string, string> fields = ParseForm(form);
            string method = Decode(Get(fields, "method"));
            string name = method.Split(':')[0].Trim();
            string version = ServerVersion;
            if (name.Equals("server version", StringComparison.OrdinalIgnoreCase))
            {
                string[] v = version.Split('.');
                return Packet(
                    "<p>method=server version:" + version + "\n" +
                    "<p>server version=\n<ul>\n" +
                    "<li>major ver=" + v[0] + "\n<li>minor ver=" + v[1] + "\n<li>phase ver=" + v[2] + "\n<li>ver incr=" + v[3] + "\n</ul>\n" +
                    "<p>source control=1\n");
            }
            if (name.Equals("put document", StringComparison.OrdinalIgnoreCase))
                return PutDocument(port, webPath, method, fields, content);
            // Every method other than these two gets an error packet here, whereas the real
            // author.dll also answers further methods, such as listing, getting and removing
            // documents.
            return Error(method, "The method '" + method + "' is not served by this stand-in.");
        }

        private static string ServerVersion
        {
            get
            {
                Version v;
                string s = Store.FarmSettings.Get("version", "6.0.2.6411").Trim();
                if (!Version.TryParse(s, out v) || v.Revision < 0) v = new Version(6, 0, 2, 6411);
                return v.ToString(4);
            }
        }

        private static string PutDocument(int port, string webPath, string method, Dictionary<string, string> form, byte[] content)
        {
            VirtualServerInfo vs = Store.VirtualServers().FirstOrDefault(v => v.Port == port);
            if (vs == null) return Error(method, "No virtual server of the farm on port " + port + ".");
            WebLocation at = Store.FindWeb(vs, webPath);
            if (at == null) return Error(method, "No web at '" + webPath + "'.");
            var web = new SPWeb(vs, at.WebDir);
            // Path segments between the web found and the one addressed belong to the document name.
            string extra = (webPath.Trim('/') + "/").Substring(Math.Min(web.ServerRelativeUrl.Trim('/').Length, webPath.Trim('/').Length)).Trim('/');

            string document = Get(form, "document");
            string docName = Unescape(Decode(Between(document, "document_name=", ";meta_info=") ?? Between(document, "document_name=", "]") ?? ""));
            docName = ((extra.Length > 0 ? extra + "/" : "") + docName.Replace('\\', '/')).Trim('/');
            string[] options = Decode(Get(form, "put_option")).Split(',').Select(o => o.Trim().ToLowerInvariant()).ToArray();
            string comment = Decode(Get(form, "comment"));
            var meta = ParseMetaInfo(document);

            string[] segs = Store.Segments(docName);
            if (segs.Length < 2) return Error(method, "'" + docName + "' is not inside a document library.");
            string listDir = Store.Child(at.WebDir, segs[0]);
            if (listDir == null || !Store.IsList(listDir)) return Error(method, "'" + segs[0] + "' is not a document library of " + web.Url + ".");
            SPList list = SPList.Create(web, listDir);

            lock (Store.Sync)
            {
                string dir = listDir;
                string url = Path.GetFileName(listDir);
                for (int i = 1; i < segs.Length - 1; i++)
                {
                    string next = Store.Child(dir, segs[i]);
                    if (next == null)
                    {
                        if (!options.Contains("createdir")) return Error(method, "The folder '" + url + "/" + segs[i] + "' does not exist.");
                        next = Path.Combine(dir, segs[i]);
                        Directory.CreateDirectory(next);
                    }
                    dir = next;
                    url += "/" + Path.GetFileName(next);
                }
                string path = Store.ChildFile(dir, segs[segs.Length - 1]) ?? Path.Combine(dir, segs[segs.Length - 1]);
                url += "/" + Path.GetFileName(path);
                var record = new FileRecord(path);
                if (record.Exists)
                {
                    if (!options.Contains("overwrite")) return Error(method, "The file '" + url + "' already exists.");
                    string by = Store.Login(record.Meta().Get("checkedoutby"));
                    if (!string.IsNullOrEmpty(by) && !by.Equals(Store.CurrentLogin, StringComparison.OrdinalIgnoreCase))
                        return Error(method, "The file '" + url + "' is checked out to " + by + ".");
                }

                bool migration = options.Contains("migrationsemantics");
                DateTime now = DateTime.UtcNow;
                string author = Store.CurrentLogin, editor = Store.CurrentLogin;
                DateTime created = now, modified = now;
                var values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                var properties = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                SPFieldCollection fields = list.Fields;
                foreach (var m in meta)
                {
                    switch (m.Key.ToLowerInvariant())
                    {
                        case "vti_author": if (migration && m.Value.Length > 0) author = m.Value; break;
                        case "vti_modifiedby": if (migration && m.Value.Length > 0) editor = m.Value; break;
                        case "vti_timecreated": if (migration) created = Values.ParseDate(m.Value) ?? now; break;
                        case "vti_timelastmodified": if (migration) modified = Values.ParseDate(m.Value) ?? now; break;
                        case "vti_title": values["Title"] = m.Value; break;
                        default:
                            SPField f = fields.Find(m.Key);
                            if (f != null && !f.BuiltIn) values[f.InternalName] = Values.Text(f.Type, m.Value);
                            else if (f != null && f.InternalName == "Title") values["Title"] = m.Value;
                            else if (f == null) properties[m.Key] = m.Value;
                            break;
                    }
                }
                // The keep_checked_out form value is parsed but never used, and WriteContent
                // always clears checkedoutby. A put that asks to keep the document checked out
                // therefore leaves it checked in here, whereas the real server keeps the
                // check-out.
                int ui = record.WriteContent(content, list.EnableVersioning, author, created, editor, modified, comment, values, properties);
                var file = new SPFile(web, listDir, path, url);
                return Packet(
                    "<p>method=" + method + "\n" +
                    "<p>message=successfully put document '" + url + "' as '" + url + "'\n" +
                    "<p>document=\n<ul>\n" +
                    "<li>document_name=" + url + "\n" +
                    "<li>meta_info=\n<ul>\n" +
                    "<li>vti_sourcecontrolversion\n<li>SR|V" + ui.ToString(CultureInfo.InvariantCulture) + "\n" +
                    "<li>vti_timecreated\n<li>TR|" + Rpc(file.TimeCreated) + "\n" +
                    "<li>vti_timelastmodified\n<li>TR|" + Rpc(file.TimeLastModified) + "\n" +
                    "<li>vti_author\n<li>SR|" + Html(author) + "\n" +
                    "<li>vti_modifiedby\n<li>SR|" + Html(editor) + "\n" +
                    "<li>vti_filesize\n<li>IR|" + content.Length.ToString(CultureInfo.InvariantCulture) + "\n" +
                    "</ul>\n</ul>\n");
            }
        }

        // ---- packet text -----------------------------------------------------------------------

        private static string Packet(string inner)
        {
            return "<html><head><title>vermeer RPC packet</title></head>\n<body>\n" + inner + "</body>\n</html>\n";
        }

        private static string Error(string method, string message)
        {
            // Every error carries the same status number and an osstatus of 0, whatever its cause.
            // The real server reports a status that depends on the error, so a client that
            // branches on it sees only one case here.
            return Packet("<p>method=" + Html(method) + "\n<p>status=\n<ul>\n<li>status=589826\n<li>osstatus=0\n<li>msg=" + Html(message) + "\n<li>osmsg=\n</ul>\n");
        }

        private static string Html(string s) { return WebUtility.HtmlEncode(s ?? ""); }

        private static string Rpc(DateTime utc)
        {
            return utc.ToString("dd MMM yyyy HH':'mm':'ss", CultureInfo.InvariantCulture) + " -0000";
        }

        // ---- request parsing -------------------------------------------------------------------

        private static readonly string[] FormKeys = { "method", "service_name", "put_option", "comment", "keep_checked_out", "document" };

        /// <summary>"key=value" pairs split at "&amp;"; a piece that starts with no known key belongs to the value before it.</summary>
        private static Dictionary<string, string> ParseForm(string form)
        {
            var result = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            string key = null;
            foreach (string piece in form.Split('&'))
            {
                int eq = piece.IndexOf('=');
                string k = eq > 0 ? piece.Substring(0, eq) : null;
                if (k != null && (FormKeys.Contains(k, StringComparer.OrdinalIgnoreCase) || key == null))
                {
                    key = k;
                    result[key] = piece.Substring(eq + 1);
                }
                else if (key != null)
                {
                    result[key] += "&" + piece;
                }
            }
            return result;
        }

        private static string Get(Dictionary<string, string> form, string key)
        {
            string v;
            return form.TryGetValue(key, out v) ? v : "";
        }

        private static string Decode(string s)
        {
            return Uri.UnescapeDataString((s ?? "").Replace('+', ' '));
        }

        private const string Special = "\\;|[]=&,{}";

        /// <summary>Drops the backslash the client puts before a special character; any other backslash
        /// (as in DEMO\alice) stays.</summary>
        private static string Unescape(string s)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < s.Length; i++)
            {
                if (s[i] == '\\' && i + 1 < s.Length && Special.IndexOf(s[i + 1]) >= 0) i++;
                sb.Append(s[i]);
            }
            return sb.ToString();
        }

        private static string Between(string s, string start, string end)
        {
            int a = s.IndexOf(start, StringComparison.Ordinal);
            if (a < 0) return null;
            a += start.Length;
            int b = s.IndexOf(end, a, StringComparison.Ordinal);
            return b < 0 ? null : s.Substring(a, b - a);
        }

        /// <summary>"meta_info=[name;TYPE|value;name;TYPE|value...]]", names and values URL-encoded.</summary>
        private static List<KeyValuePair<string, string>> ParseMetaInfo(string document)
        {
            var list = new List<KeyValuePair<string, string>>();
            int a = document.IndexOf("meta_info=[", StringComparison.Ordinal);
            if (a < 0) return list;
            string inner = document.Substring(a + "meta_info=[".Length);
            int end = inner.IndexOf(']');
            if (end >= 0) inner = inner.Substring(0, end);
            string[] parts = inner.Split(';');
            for (int i = 0; i + 1 < parts.Length; i += 2)
            {
                string name = Unescape(Decode(parts[i]));
                string typed = parts[i + 1];
                int bar = typed.IndexOf('|');
                string value = Unescape(Decode(bar >= 0 ? typed.Substring(bar + 1) : typed));
                list.Add(new KeyValuePair<string, string>(name, value));
            }
            return list;
        }
    }
}
