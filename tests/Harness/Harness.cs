// Test harness: drives the started site over HTTP as a signed-in user and puts test data in the database.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using Npgsql;

namespace Harness
{
    public static class Settings
    {
        /// <summary>
        /// Field initializers run in order, so Root is found first. FindRoot throws if no
        /// settings.env is found above the output folder, even when SETTINGS names another file.
        /// </summary>
        public static readonly string Root = FindRoot();
        /// <summary>
        /// Reads KEY=VALUE lines: the key ends at the first '=', so a value may itself contain '='.
        /// Lines starting with '#' or holding no '=' are skipped, and a repeated key makes
        /// ToDictionary throw during static initialization.
        /// </summary>
        static readonly Dictionary<string, string> values = File.ReadAllLines(Environment.GetEnvironmentVariable("SETTINGS") ?? Path.Combine(Root, "settings.env"))
            .Where(l => l.Contains("=") && !l.StartsWith("#"))
            .ToDictionary(l => l.Substring(0, l.IndexOf('=')), l => l.Substring(l.IndexOf('=') + 1));
        /// <summary>
        /// A missing key throws KeyNotFoundException.
        /// </summary>
        public static string Get(string key) => values[key];
        public static string BaseUrl => "http://127.0.0.1:" + Get("SITE_PORT") + "/";

        static string FindRoot()
        {
            // Walks up from the test output folder until a folder holds settings.env. Failing
            // that, d ends as null and the next line throws.
            var d = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (d != null && !File.Exists(Path.Combine(d.FullName, "settings.env"))) d = d.Parent;
            return d?.FullName ?? throw new InvalidOperationException("settings.env not found");
        }
    }

    /// <summary>A browser session: cookies, basic auth, the last page and its form fields.</summary>
    public class Browser
    {
        /// <summary>
        /// One cookie container per Browser keeps the session cookies across requests and
        /// redirects.
        /// </summary>
        readonly CookieContainer cookies = new CookieContainer();
        readonly string user, password;
        public string Url { get; private set; }
        public string Html { get; private set; } = "";
        public int Status { get; private set; }
        public string ContentType { get; private set; }
        public string Disposition { get; private set; }
        public byte[] Body { get; private set; }

        /// <summary>
        /// The user and password go as Basic authorization on every request Send makes.
        /// </summary>
        public Browser(string user = "admin", string password = "admin") { this.user = user; this.password = password; }

        public string Get(string path) => Send("GET", Absolute(path), null, null);

        /// <summary>Posts the current form back, as __doPostBack(target, argument) does, with changed fields.</summary>
        public string PostBack(string eventTarget, object fields = null, string eventArgument = "")
        {
            // Starts from the fields of the last page loaded, so a page must have been loaded
            // first; with no page the form is empty.
            var form = FormFields();
            form["__EVENTTARGET"] = eventTarget;
            form["__EVENTARGUMENT"] = eventArgument;
            Merge(form, fields);
            return Send("POST", Url, Encode(form), "application/x-www-form-urlencoded");
        }

        /// <summary>Clicks a submit button (name attribute, e.g. "btnPesquisar" or "grdDados$ctl02$btnX").</summary>
        public string Click(string buttonName, object fields = null, string fileField = null, string fileName = null, byte[] file = null)
        {
            var form = FormFields();
            form["__EVENTTARGET"] = "";
            form["__EVENTARGUMENT"] = "";
            // Sends the button's own value attribute when it has one, or its name otherwise. Image
            // buttons are skipped by FormFields, so their .x and .y must come in fields.
            form[buttonName] = ValueOf(buttonName) ?? buttonName;
            Merge(form, fields);
            if (fileField == null) return Send("POST", Url, Encode(form), "application/x-www-form-urlencoded");
            // A GUID in the boundary keeps it from appearing inside the field values or the file.
            string boundary = "----harness" + Guid.NewGuid().ToString("N");
            var body = new MemoryStream();
            void Write(string s) { var b = Encoding.UTF8.GetBytes(s); body.Write(b, 0, b.Length); }
            // Every form field becomes its own part, written before the file part.
            foreach (var kv in form)
                Write("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + kv.Key + "\"\r\n\r\n" + kv.Value + "\r\n");
            Write("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + fileField + "\"; filename=\"" + fileName + "\"\r\nContent-Type: application/octet-stream\r\n\r\n");
            body.Write(file, 0, file.Length);
            // The closing boundary ends with "--", which marks the last part.
            Write("\r\n--" + boundary + "--\r\n");
            return Send("POST", Url, body.ToArray(), "multipart/form-data; boundary=" + boundary);
        }

        /// <summary>The form fields a browser would send for the current page (hidden, text, checked, selected).</summary>
        public Dictionary<string, string> FormFields()
        {
            var form = new Dictionary<string, string>();
            foreach (Match m in Regex.Matches(Html, @"<input\b[^>]*>", RegexOptions.IgnoreCase))
            {
                // An input with no type counts as text.
                string name = Attr(m.Value, "name"), type = (Attr(m.Value, "type") ?? "text").ToLowerInvariant();
                // Buttons and file inputs are left out, as a browser sends them only when clicked
                // or filled.
                if (name == null || type == "submit" || type == "button" || type == "image" || type == "file") continue;
                // Unchecked boxes and radios send nothing; for a radio group, only the checked one
                // is kept.
                if ((type == "checkbox" || type == "radio") && !Regex.IsMatch(m.Value, @"\bchecked\b", RegexOptions.IgnoreCase)) continue;
                // A checked box with no value sends "on"; a later input with the same name
                // overwrites an earlier one.
                form[name] = Attr(m.Value, "value") ?? (type == "checkbox" ? "on" : "");
            }
            foreach (Match m in Regex.Matches(Html, @"<select\b([^>]*)>(.*?)</select>", RegexOptions.IgnoreCase | RegexOptions.Singleline))
            {
                string name = Attr(m.Groups[1].Value, "name");
                if (name == null) continue;
                var options = Regex.Matches(m.Groups[2].Value, @"<option\b[^>]*>", RegexOptions.IgnoreCase).Cast<Match>().ToList();
                // A select sends its selected option, or its first option when none is marked; a
                // select with no options sends nothing.
                var chosen = options.FirstOrDefault(o => Regex.IsMatch(o.Value, @"\bselected\b", RegexOptions.IgnoreCase)) ?? options.FirstOrDefault();
                if (chosen != null) form[name] = Attr(chosen.Value, "value") ?? "";
            }
            foreach (Match m in Regex.Matches(Html, @"<textarea\b([^>]*)>(.*?)</textarea>", RegexOptions.IgnoreCase | RegexOptions.Singleline))
            {
                string name = Attr(m.Groups[1].Value, "name");
                if (name != null) form[name] = Regex.Replace(WebUtility.HtmlDecode(m.Groups[2].Value), "^\r?\n", ""); // a browser drops the newline after <textarea>
            }
            return form;
        }

        /// <summary>Text of the element with the given id, tags stripped.</summary>
        public string Text(string id)
        {
            // The \1 backreference closes on the same tag name. Matching is non-greedy, so an
            // inner element of that tag name ends the match early. Returns null when the id is
            // absent.
            var m = Regex.Match(Html, "<(\\w+)\\b[^>]*\\bid=\"" + Regex.Escape(id) + "\"[^>]*>(.*?)</\\1>", RegexOptions.Singleline);
            return m.Success ? WebUtility.HtmlDecode(Regex.Replace(m.Groups[2].Value, "<[^>]+>", "")).Trim() : null;
        }

        /// <summary>The rows of a table (GridView) by id: each row's cell texts.</summary>
        public List<List<string>> Rows(string id)
        {
            // An absent table leaves Groups[1] empty and the result is an empty list. The first
            // </table> ends the match.
            var t = Regex.Match(Html, "<table\\b[^>]*\\bid=\"" + Regex.Escape(id) + "\"[^>]*>(.*?)</table>", RegexOptions.Singleline);
            return Regex.Matches(t.Groups[1].Value, @"<tr\b[^>]*>(.*?)</tr>", RegexOptions.Singleline).Cast<Match>()
                .Select(r => Regex.Matches(r.Groups[1].Value, @"<t[dh]\b[^>]*>(.*?)</t[dh]>", RegexOptions.Singleline).Cast<Match>()
                    .Select(c => WebUtility.HtmlDecode(Regex.Replace(c.Groups[1].Value, "<[^>]+>", "")).Replace('\u00a0', ' ').Trim()).ToList())
                .ToList();
        }

        string ValueOf(string name)
        {
            // Finds the first input with this exact name; null when none exists or it has no
            // value.
            var m = Regex.Match(Html, "<input\\b[^>]*\\bname=\"" + Regex.Escape(name) + "\"[^>]*>", RegexOptions.IgnoreCase);
            return m.Success ? Attr(m.Value, "value") : null;
        }

        static string Attr(string tag, string name)
        {
            // Reads only double-quoted attributes and decodes entities in the value.
            var m = Regex.Match(tag, "\\b" + name + "=\"([^\"]*)\"", RegexOptions.IgnoreCase);
            return m.Success ? WebUtility.HtmlDecode(m.Groups[1].Value) : null;
        }

        static void Merge(Dictionary<string, string> form, object fields)
        {
            // A dictionary is copied as given, so keys may already contain "$".
            if (fields is IDictionary<string, string> d) { foreach (var kv in d) form[kv.Key] = kv.Value; return; }
            // Property names cannot hold "$", so "__" stands for it, as in grdDados$ctl02$btnX.
            if (fields != null)
                foreach (var p in fields.GetType().GetProperties()) form[p.Name.Replace("__", "$")] = Convert.ToString(p.GetValue(fields));
        }

        /// <summary>
        /// Keys and values are percent-encoded and joined with '&amp;'; a null value is sent as
        /// empty.
        /// </summary>
        static byte[] Encode(Dictionary<string, string> form) => Encoding.UTF8.GetBytes(string.Join("&",
            form.Select(kv => Uri.EscapeDataString(kv.Key) + "=" + Uri.EscapeDataString(kv.Value ?? ""))));

        /// <summary>
        /// A path not starting with "http" is taken as relative to the site root.
        /// </summary>
        string Absolute(string path) => path.StartsWith("http") ? path : Settings.BaseUrl + path.TrimStart('/');

        string Send(string method, string url, byte[] body, string contentType)
        {
            // Each pass sends one request; a redirect loops back with the new address.
            for (int redirects = 0; ; redirects++)
            {
                var req = (HttpWebRequest)WebRequest.Create(url);
                req.Method = method;
                req.CookieContainer = cookies;
                // Redirects are followed by hand, so every hop carries the cookies and the
                // authorization header.
                req.AllowAutoRedirect = false;
                req.Timeout = 120000;
                req.Headers["Authorization"] = "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(user + ":" + password));
                if (body != null)
                {
                    req.ContentType = contentType;
                    using (var s = req.GetRequestStream()) s.Write(body, 0, body.Length);
                }
                HttpWebResponse res;
                // An error status such as 403 arrives as a WebException. It is read like any page,
                // so tests can check Status. Failures with no response, such as a timeout or a
                // refused connection, still throw.
                try { res = (HttpWebResponse)req.GetResponse(); }
                catch (WebException ex) when (ex.Response != null) { res = (HttpWebResponse)ex.Response; }
                using (res)
                using (var ms = new MemoryStream())
                {
                    res.GetResponseStream().CopyTo(ms);
                    Status = (int)res.StatusCode;
                    ContentType = res.ContentType;
                    Disposition = res.Headers["Content-Disposition"];
                    Body = ms.ToArray();
                    Url = res.ResponseUri.ToString();
                    string location = res.Headers["Location"];
                    // After five redirects the 3xx response itself is kept as the page.
                    if (Status >= 300 && Status < 400 && location != null && redirects < 5)
                    {
                        // The Location is resolved against the current address, so relative
                        // redirects work.
                        url = new Uri(new Uri(url), location).ToString();
                        // Each followed redirect is a GET without a body, whatever the first
                        // method was.
                        method = "GET"; body = null;
                        continue;
                    }
                    // Url becomes the address last requested, which later postbacks post to.
                    Url = url;
                    // Html is the body decoded as UTF-8 even for downloads; Body keeps the raw
                    // bytes for those.
                    Html = Encoding.UTF8.GetString(Body);
                    return Html;
                }
            }
        }
    }

    /// <summary>The test database (PostgreSQL behind the stand-in), in PostgreSQL's own SQL.</summary>
    public static class Db
    {
        /// <summary>
        /// With pooling off, each disposed connection really closes.
        /// </summary>
        static string ConnectionString => "Host=127.0.0.1;Port=" + Settings.Get("DB_PORT") + ";Database=" + Settings.Get("DB_NAME") +
            ";Username=" + Settings.Get("DB_USER") + ";Password=" + Settings.Get("DB_PASSWORD") + ";Pooling=false";

        public static int Exec(string sql, params object[] values)
        {
            // Each call opens its own connection and closes it in finally, even when the SQL
            // fails.
            using (var c = Command(sql, values)) try { return c.ExecuteNonQuery(); } finally { c.Connection.Dispose(); }
        }

        public static object Scalar(string sql, params object[] values)
        {
            // DBNull comes back as null, so a NULL result and no row both read as null.
            using (var c = Command(sql, values)) try { var v = c.ExecuteScalar(); return v is DBNull ? null : v; } finally { c.Connection.Dispose(); }
        }

        /// <summary>Empties every table and loads the first-run data again.</summary>
        public static void Reset()
        {
            // Truncates every table of the public and dbo schemas in a single TRUNCATE. When no
            // table exists, t stays null and nothing runs.
            Exec(@"DO $$ DECLARE t text; BEGIN
                SELECT string_agg(format('%I.%I', schemaname, tablename), ',') INTO t FROM pg_tables WHERE schemaname IN ('public','dbo');
                IF t IS NOT NULL THEN EXECUTE 'TRUNCATE ' || t; END IF; END $$");
            // firstrun.sql then restores the rows the site needs to start, which the tests rely
            // on.
            Exec(File.ReadAllText(Path.Combine(Settings.Root, "db", "firstrun.sql")));
        }

        /// <summary>Values are passed as parameters @p0, @p1 ... in order.</summary>
        static NpgsqlCommand Command(string sql, object[] values)
        {
            // The command owns an open connection; Exec and Scalar dispose it, so a caller of
            // Command must do so too.
            var conn = new NpgsqlConnection(ConnectionString);
            conn.Open();
            var cmd = new NpgsqlCommand(sql, conn);
            // The i-th value binds to @pi; a null becomes SQL NULL. Repeated uses of one name,
            // such as @p0, all take the same value.
            for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("p" + i, values[i] ?? DBNull.Value);
            return cmd;
        }
    }
}
