// Stand-in for the web platform's REST server: sign-in, security context and CSRF token, file
// check-in and download, documents, tasks, people search and engineering items, kept in memory.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Web;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace PlatformServer
{
    /// <summary>
    /// Listens on http://127.0.0.1:port/. The passport (/passport/login) signs in a user whose
    /// CASTGC cookie holds that user's ticket and sends the browser back to the space with a
    /// one-time service ticket; the space (/space/...) turns it into a session cookie. Without a
    /// valid cookie the passport answers its sign-in page. Files go through /fcs/ on tickets.
    /// </summary>
    public sealed class PlatformServer : IDisposable
    {
        /// <summary>
        /// Start runs Serve on a background thread that takes one request at a time, so the
        /// dictionaries below are used only from that thread and are not locked. Handle answers the
        /// passport and /fcs/ routes itself. It sends a /space/ request with no session to the
        /// passport, checks the CSRF header on each non-GET and the SecurityContext header on
        /// modeler paths, then lets Route choose by method and path. Service, check-in, receipt and
        /// download tickets are each removed once redeemed. An HttpError becomes its status; any
        /// other exception becomes a 500.
        /// </summary>
        private static readonly string[] TaskStates = { "Create", "Assign", "Active", "Review", "Complete" };
        private const string CsrfHeader = "CSRFToken";

        private readonly HttpListener _listener = new HttpListener();
        private readonly Dictionary<string, string> _ticketsByUser;
        private readonly string _collabSpace;
        private Thread _thread;
        private int _nextId;

        private readonly Dictionary<string, string> _serviceTickets = new Dictionary<string, string>();
        private readonly Dictionary<string, Session> _sessions = new Dictionary<string, Session>();
        private readonly HashSet<string> _checkinTickets = new HashSet<string>();
        private readonly Dictionary<string, StoredFile> _receipts = new Dictionary<string, StoredFile>();
        private readonly Dictionary<string, StoredFile> _downloadTickets = new Dictionary<string, StoredFile>();
        private readonly Dictionary<string, Document> _documents = new Dictionary<string, Document>();
        private readonly Dictionary<string, TaskItem> _tasks = new Dictionary<string, TaskItem>();
        private readonly Dictionary<string, EngItem> _engItems = new Dictionary<string, EngItem>();

        public PlatformServer(int port, IDictionary<string, string> ticketsByUser, string collabSpace = "Common Space")
        {
            Port = port;
            _ticketsByUser = new Dictionary<string, string>(ticketsByUser, StringComparer.OrdinalIgnoreCase);
            _collabSpace = collabSpace;
            _listener.Prefixes.Add(BaseUrl + "/");
        }

        public int Port { get; }
        public string BaseUrl => $"http://127.0.0.1:{Port}";
        public string SpaceUrl => BaseUrl + "/space";
        public string PassportUrl => BaseUrl + "/passport";

        /// <summary>
        /// A loopback port that nothing listens on now.
        /// </summary>
        public static int FreePort()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            int port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            return port;
        }

        public void Start()
        {
            _listener.Start();
            _thread = new Thread(Serve) { IsBackground = true, Name = "PlatformServer" };
            _thread.Start();
        }

        public void Dispose()
        {
            if (_listener.IsListening)
                _listener.Stop();
            _listener.Close();
        }

        private void Serve()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try { context = _listener.GetContext(); }
                catch (Exception) { return; }
                try { Handle(context); }
                catch (HttpError e) { Send(context.Response, e.Status, "text/plain", e.Message); }
                catch (Exception e) { Send(context.Response, 500, "text/plain", e.Message); }
            }
        }

        private string NewId(string prefix) => $"{prefix}{Interlocked.Increment(ref _nextId):X8}{Guid.NewGuid().ToString("N").Substring(0, 16).ToUpperInvariant()}";

        #region Routing

        private void Handle(HttpListenerContext context)
        {
            var request = context.Request;
            var response = context.Response;
            string raw = request.RawUrl;
            int q = raw.IndexOf('?');
            string path = Uri.UnescapeDataString(q < 0 ? raw : raw.Substring(0, q));
            var query = HttpUtility.ParseQueryString(q < 0 ? "" : raw.Substring(q));

            if (path == "/passport/login")
            {
                PassportLogin(request, response, query["service"]);
                return;
            }
            if (path == "/fcs/checkin" && request.HttpMethod == "POST")
            {
                Send(response, 200, "text/plain", Checkin(request));
                return;
            }
            if (path == "/fcs/download" && request.HttpMethod == "GET")
            {
                if (!_downloadTickets.TryGetValue(query["ticket"] ?? "", out StoredFile file))
                    throw new HttpError(403, "invalid download ticket");
                _downloadTickets.Remove(query["ticket"]);
                response.ContentType = "application/octet-stream";
                response.ContentLength64 = file.Content.Length;
                response.OutputStream.Write(file.Content, 0, file.Content.Length);
                response.Close();
                return;
            }
            if (!path.StartsWith("/space/"))
                throw new HttpError(404, "not found");

            var session = SpaceSession(request, response, query["ticket"]);
            if (session == null)
            {
                response.Redirect($"{PassportUrl}/login?service={Uri.EscapeDataString(BaseUrl + raw)}");
                response.Close();
                return;
            }
            string method = request.HttpMethod;
            if (method != "GET" && request.Headers[CsrfHeader] != session.Csrf)
                throw new HttpError(403, "CSRF token missing or wrong");
            path = path.Substring("/space".Length);
            if (path.StartsWith("/resources/v1/modeler/") && request.Headers["SecurityContext"] != session.SecurityContext)
                throw new HttpError(403, "security context missing or wrong");

            JToken body = null;
            if (request.HasEntityBody)
            {
                using (var reader = new StreamReader(request.InputStream, Encoding.UTF8))
                {
                    string text = reader.ReadToEnd();
                    if (text.Length > 0)
                        body = JToken.Parse(text);
                }
            }
            Send(response, 200, "application/json", Route(method, path, query, body, session).ToString(Formatting.None));
        }

        private JToken Route(string method, string path, System.Collections.Specialized.NameValueCollection query, JToken body, Session session)
        {
            const string docs = "/resources/v1/modeler/documents";
            const string items = "/resources/v1/modeler/dseng/dseng:EngItem";
            const string tasks = "/resources/v1/modeler/tasks";
            string[] rest;

            if (method == "GET" && path == "/resources/pno/person/getsecuritycontext")
                return new JObject { ["SecurityContext"] = session.SecurityContext };
            if (method == "GET" && path == "/resources/v1/application/CSRF")
                return new JObject { ["csrf"] = new JObject { ["name"] = CsrfHeader, ["value"] = session.Csrf } };
            if (method == "GET" && path == "/resources/v1/modeler/people/search")
                return Data(_ticketsByUser.Keys.Where(u => Contains(u, query["searchStr"])).Select(u => new JObject { ["id"] = u, ["name"] = u }));

            if (method == "PUT" && path == docs + "/files/CheckinTicket")
            {
                string ticket = NewId("CI");
                _checkinTickets.Add(ticket);
                var data = new JObject { ["ticketURL"] = BaseUrl + "/fcs/checkin", ["ticketParamName"] = "ticket", ["ticketParamVal"] = ticket };
                return new JObject { ["FCSTicketCollection"] = new JArray(new JObject { ["checkinTicketData"] = data }) };
            }
            if (method == "POST" && path == docs)
                return Data(Items(body).Select(d => CreateDocument(d, session).ToJson()));
            if (method == "GET" && path == docs + "/search")
                return Data(_documents.Values.Where(d => Contains(d.Title, query["searchStr"])).Select(d => d.ToJson()));
            if ((rest = Under(path, docs)) != null)
            {
                var doc = Find(_documents, rest[0]);
                if (rest.Length == 1 && method == "GET")
                    return Data(new[] { doc.ToJson() });
                if (rest.Length == 2 && rest[1] == "files" && method == "GET")
                    return Data(doc.Files.Select(f => f.ToJson()));
                if (rest.Length == 2 && rest[1] == "files" && method == "POST")
                {
                    doc.Files.AddRange(Items(body).Select(f => TakeReceipt(f)));
                    return Data(new[] { doc.ToJson() });
                }
                if (rest.Length == 3 && rest[1] == "files" && rest[2] == "DownloadTicket" && method == "PUT")
                {
                    var file = doc.Files.LastOrDefault() ?? throw new HttpError(404, "document has no file");
                    string ticket = NewId("DL");
                    _downloadTickets[ticket] = file;
                    var data = new JObject { ["ticketURL"] = $"{BaseUrl}/fcs/download?ticket={ticket}", ["fileName"] = file.Title };
                    return new JObject { ["FCSTicketCollection"] = new JArray(new JObject { ["downloadTicketDataelement"] = data }) };
                }
            }

            if (method == "POST" && path == items)
                return Products(((JArray)body["ItemRequestModels"]).Select(r => CreateEngItem(r, session)).ToList());
            if (method == "GET" && path == items + "/search")
                return Products(SearchEngItems(query["$searchStr"]).ToList());
            if ((rest = Under(path, items)) != null && rest.Length == 1 && method == "GET")
                return Products(new List<EngItem> { Find(_engItems, rest[0]) });
            if ((rest = Under(path, items)) != null && rest.Length == 2 && rest[1] == "dseng:EngInstance" && method == "POST")
            {
                var parent = Find(_engItems, rest[0]);
                var placed = new List<string>();
                foreach (var instance in (JArray)body["Instances"])
                {
                    // An item, or a document (a part saved by the CAD host).
                    string child = (string)instance["ReferencedObject"]?["Identifier"];
                    if (!_documents.ContainsKey(child ?? ""))
                        child = Find(_engItems, child).Id;
                    parent.Instances.Add(child);
                    placed.Add(child);
                }
                parent.Modified = DateTime.Now;
                return new JObject { ["TotalItems"] = placed.Count, ["PhysicalProducts"] = new JArray(placed.Select(id => new JObject { ["ID"] = id })) };
            }

            if (method == "POST" && path == tasks)
                return Data(Items(body).Select(t => CreateTask(t, session).ToJson()));
            if (method == "GET" && path == tasks)
                return Data(_tasks.Values.Where(t => t.Matches(query)).Select(t => t.ToJson()));
            if ((rest = Under(path, tasks)) != null)
            {
                var task = Find(_tasks, rest[0]);
                if (rest.Length == 1 && method == "GET")
                    return Data(new[] { task.ToJson() });
                if (rest.Length == 1 && method == "PUT")
                {
                    foreach (var change in Items(body))
                        UpdateTask(task, change);
                    return Data(new[] { task.ToJson() });
                }
                if (rest.Length == 1 && method == "DELETE")
                {
                    _tasks.Remove(task.Id);
                    return new JObject();
                }
                if (rest.Length == 2 && method == "POST" && task.Lists.TryGetValue(rest[1], out List<string> list))
                {
                    foreach (var entry in Items(body))
                    {
                        string id = (string)entry["id"];
                        CheckListEntry(rest[1], id);
                        if (!list.Contains(id, StringComparer.OrdinalIgnoreCase))
                            list.Add(id);
                    }
                    return Data(new[] { task.ToJson() });
                }
                if (rest.Length == 3 && method == "DELETE" && task.Lists.TryGetValue(rest[1], out list))
                {
                    if (list.RemoveAll(i => string.Equals(i, rest[2], StringComparison.OrdinalIgnoreCase)) == 0)
                        throw new HttpError(404, $"{rest[2]} is not in {rest[1]}");
                    return Data(new[] { task.ToJson() });
                }
            }
            throw new HttpError(404, $"no {method} {path}");
        }

        #endregion

        #region Sign-in

        private void PassportLogin(HttpListenerRequest request, HttpListenerResponse response, string service)
        {
            string ticket = request.Cookies["CASTGC"]?.Value;
            string user = ticket == null ? null : _ticketsByUser.FirstOrDefault(u => u.Value == ticket).Key;
            if (user == null || string.IsNullOrEmpty(service))
            {
                // The posted form is never read, so a user is signed in only by a CASTGC cookie
                // that already holds their ticket. The platform's passport, by contrast, checks a
                // posted user name and password.
                Send(response, 200, "text/html", "<html><body><form method=\"post\">User <input name=\"username\"/> Password <input name=\"password\" type=\"password\"/> <input type=\"submit\" value=\"Sign in\"/></form></body></html>");
                return;
            }
            string serviceTicket = NewId("ST-");
            _serviceTickets[serviceTicket] = user;
            response.Redirect(service + (service.Contains("?") ? "&" : "?") + "ticket=" + serviceTicket);
            response.Close();
        }

        /// <summary>
        /// The session of the request's cookie, or a new one for a valid service ticket; null if
        /// the caller has to sign in first.
        /// </summary>
        private Session SpaceSession(HttpListenerRequest request, HttpListenerResponse response, string serviceTicket)
        {
            string sessionId = request.Cookies["SESSION"]?.Value;
            if (sessionId != null && _sessions.TryGetValue(sessionId, out Session session))
                return session;
            if (serviceTicket == null || !_serviceTickets.TryGetValue(serviceTicket, out string user))
                return null;
            _serviceTickets.Remove(serviceTicket);
            // Every user gets the Leader role in the one configured collaborative space in this
            // stub, whereas the platform gives each user only the roles granted to them.
            session = new Session { User = user, Csrf = Guid.NewGuid().ToString("N"), SecurityContext = $"Leader.{user}.{_collabSpace}" };
            sessionId = Guid.NewGuid().ToString("N");
            _sessions[sessionId] = session;
            response.Headers.Add("Set-Cookie", $"SESSION={sessionId}; Path=/");
            return session;
        }

        #endregion

        #region Files and documents

        /// <summary>
        /// Takes a multipart form holding a check-in ticket field and one file; answers the receipt.
        /// </summary>
        private string Checkin(HttpListenerRequest request)
        {
            var latin1 = Encoding.GetEncoding("ISO-8859-1");
            var boundary = Regex.Match(request.ContentType ?? "", "boundary=\"?([^\";]+)").Groups[1].Value;
            if (boundary.Length == 0)
                throw new HttpError(400, "not a multipart form");
            string body;
            using (var reader = new StreamReader(request.InputStream, latin1))
                body = reader.ReadToEnd();

            string ticket = null, fileName = null;
            byte[] content = null;
            foreach (var part in body.Split(new[] { "--" + boundary }, StringSplitOptions.None))
            {
                int headerEnd = part.IndexOf("\r\n\r\n");
                if (headerEnd < 0)
                    continue;
                string headers = part.Substring(0, headerEnd);
                string value = part.Substring(headerEnd + 4);
                if (value.EndsWith("\r\n"))
                    value = value.Substring(0, value.Length - 2);
                string name = Regex.Match(headers, "name=\"([^\"]*)\"").Groups[1].Value;
                var file = Regex.Match(headers, "filename=\"([^\"]*)\"");
                if (file.Success)
                {
                    fileName = file.Groups[1].Value;
                    content = latin1.GetBytes(value);
                }
                else if (name == "ticket")
                    ticket = value;
            }
            if (ticket == null || !_checkinTickets.Remove(ticket))
                throw new HttpError(403, "invalid check-in ticket");
            if (content == null)
                throw new HttpError(400, "no file in the form");
            string receipt = NewId("RC");
            _receipts[receipt] = new StoredFile { Title = fileName, Content = content };
            return receipt;
        }

        /// <summary>
        /// Makes a document file of the upload that the file entry's receipt names.
        /// </summary>
        private StoredFile TakeReceipt(JToken fileEntry)
        {
            var elements = fileEntry["dataelements"] ?? throw new HttpError(400, "file without dataelements");
            string receipt = (string)elements["receipt"] ?? "";
            if (!_receipts.TryGetValue(receipt, out StoredFile upload))
                throw new HttpError(400, $"unknown receipt {receipt}");
            _receipts.Remove(receipt);
            return new StoredFile
            {
                Id = NewId("F"),
                Title = (string)elements["title"] ?? upload.Title,
                Format = (string)elements["format"],
                Comments = (string)elements["comments"],
                Content = upload.Content
            };
        }

        private Document CreateDocument(JToken request, Session session)
        {
            var elements = request["DocObjectDataElement"] ?? new JObject();
            var doc = new Document
            {
                Id = NewId("D"),
                Type = (string)request["DocType"] ?? "Document",
                Title = (string)elements["title"],
                CollabSpace = (string)elements["collabspace"] ?? _collabSpace,
                State = (string)elements["state"],
                Comments = (string)elements["comments"],
                Owner = session.User
            };
            var files = request["relateddata"]?["files"] as JArray;
            if (files != null)
                doc.Files.AddRange(files.Select(f => TakeReceipt(f)));
            _documents[doc.Id] = doc;
            return doc;
        }

        #endregion

        #region Engineering items

        private EngItem CreateEngItem(JToken request, Session session)
        {
            var attributes = request["Attributes"] ?? new JObject();
            var item = new EngItem
            {
                Id = NewId("E"),
                Type = (string)request["ObjectType"],
                Title = (string)attributes["Title"],
                Description = (string)attributes["Description"],
                PartNumber = (string)attributes["EnterpriseReference"]?["PartNumber"],
                Kind = attributes["PLMPCBPhysicalComponent"] != null ? "PLMPCBPhysicalComponent" : attributes["PLMPCB3DPackage"] != null ? "PLMPCB3DPackage" : "",
                Owner = session.User,
                CollabSpace = session.SecurityContext.Substring(session.SecurityContext.LastIndexOf('.') + 1),
                Modified = DateTime.Now
            };
            item.Name = "prd-" + item.Id.ToLowerInvariant();
            _engItems[item.Id] = item;
            return item;
        }

        /// <summary>
        /// The search string is terms "([attribute]:value)" joined by AND; a value may be quoted.
        /// </summary>
        private IEnumerable<EngItem> SearchEngItems(string searchStr)
        {
            // Only four attributes are known here, each matched by whole, case-insensitive
            // equality, unlike the platform's search, which accepts many more attributes and
            // partial matches.
            var terms = Regex.Matches(searchStr ?? "", "\\(\\[([^\\]]+)\\]:(?:\"([^\"]*)\"|([^)]*))\\)").Cast<Match>()
                .Select(m => new KeyValuePair<string, string>(m.Groups[1].Value, m.Groups[2].Success ? m.Groups[2].Value : m.Groups[3].Value)).ToList();
            if (terms.Count == 0)
                throw new HttpError(400, "empty search");
            Func<EngItem, string, string> attribute = (item, name) =>
            {
                switch (name)
                {
                    case "ds6w:label": return item.Title;
                    case "ds6w:type": return item.Type;
                    case "ds6w:kind": return item.Kind;
                    case "ds6w:project": return item.CollabSpace;
                    default: throw new HttpError(400, $"unknown search attribute {name}");
                }
            };
            return _engItems.Values.Where(item => terms.All(t => string.Equals(attribute(item, t.Key), t.Value, StringComparison.OrdinalIgnoreCase)));
        }

        private static JObject Products(List<EngItem> items) =>
            new JObject { ["TotalItems"] = items.Count, ["PhysicalProducts"] = new JArray(items.Select(i => i.ToJson())) };

        #endregion

        #region Tasks

        private TaskItem CreateTask(JToken request, Session session)
        {
            var task = new TaskItem
            {
                Id = NewId("T"),
                Title = (string)request["title"],
                Description = (string)request["description"],
                State = TaskStates[0],
                Owner = session.User
            };
            UpdateTask(task, request);
            _tasks[task.Id] = task;
            return task;
        }

        private static void UpdateTask(TaskItem task, JToken change)
        {
            string state = (string)change["state"];
            if (state != null)
                task.State = TaskStates.FirstOrDefault(s => string.Equals(s, state, StringComparison.OrdinalIgnoreCase)) ?? throw new HttpError(400, $"unknown task state {state}");
            if (change["synopsis"] != null)
                task.Synopsis = (string)change["synopsis"];
            if (change["comments"] != null)
                task.Comments = (string)change["comments"];
        }

        private void CheckListEntry(string list, string id)
        {
            bool known = list == "assignees" || list == "coowners" ? _ticketsByUser.ContainsKey(id ?? "")
                : list == "deliverables" ? _documents.ContainsKey(id ?? "")
                : !string.IsNullOrEmpty(id);
            if (!known)
                throw new HttpError(400, $"unknown {list} entry {id}");
        }

        #endregion

        #region Helpers

        private static IEnumerable<JToken> Items(JToken body) => (body?["data"] as JArray) ?? throw new HttpError(400, "request without data");

        private static JObject Data(IEnumerable<JToken> items) => new JObject { ["data"] = new JArray(items) };

        private static bool Contains(string text, string part) => (text ?? "").IndexOf(part ?? "", StringComparison.OrdinalIgnoreCase) >= 0;

        /// <summary>
        /// The segments of path after root, or null when path is not below root.
        /// </summary>
        private static string[] Under(string path, string root) =>
            path.StartsWith(root + "/") ? path.Substring(root.Length + 1).Split('/') : null;

        private static T Find<T>(Dictionary<string, T> store, string id) =>
            store.TryGetValue(id ?? "", out T found) ? found : throw new HttpError(404, $"no object {id}");

        private static void Send(HttpListenerResponse response, int status, string contentType, string text)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(text ?? "");
            response.StatusCode = status;
            response.ContentType = contentType + "; charset=utf-8";
            response.ContentLength64 = bytes.Length;
            response.OutputStream.Write(bytes, 0, bytes.Length);
            response.Close();
        }

        #endregion

        #region Stored objects

        private sealed class HttpError : Exception
        {
            public HttpError(int status, string message) : base(message) { Status = status; }
            public int Status { get; }
        }

        private sealed class Session
        {
            public string User, Csrf, SecurityContext;
        }

        private sealed class StoredFile
        {
            public string Id, Title, Format, Comments;
            public byte[] Content;

            public JObject ToJson() => new JObject
            {
                ["id"] = Id,
                ["type"] = "Document",
                ["dataelements"] = new JObject { ["title"] = Title, ["format"] = Format, ["comments"] = Comments, ["size"] = Content.Length }
            };
        }

        private sealed class Document
        {
            public string Id, Type, Title, CollabSpace, State, Comments, Owner;
            public readonly List<StoredFile> Files = new List<StoredFile>();

            public JObject ToJson() => new JObject
            {
                ["id"] = Id,
                ["DocType"] = Type,
                ["DocObjectDataElement"] = new JObject { ["title"] = Title, ["collabspace"] = CollabSpace, ["state"] = State, ["comments"] = Comments },
                ["relateddata"] = new JObject { ["files"] = new JArray(Files.Select(f => f.ToJson())) }
            };
        }

        private sealed class EngItem
        {
            public string Id, Type, Title, Name, Description, PartNumber, Kind, Owner, CollabSpace;
            public DateTime Modified;
            public readonly List<string> Instances = new List<string>();

            public JObject ToJson() => new JObject
            {
                ["ID"] = Id,
                ["Title"] = Title,
                ["Name"] = Name,
                ["Revision"] = "A",
                ["State"] = "IN_WORK",
                ["Description"] = Description,
                ["Owner"] = Owner,
                ["LastModifiedDateTime"] = Modified,
                ["CollabSpace"] = CollabSpace,
                ["Instances"] = new JArray(Instances)
            };
        }

        private sealed class TaskItem
        {
            public string Id, Title, Description, Comments, State, Synopsis, Owner;
            public readonly Dictionary<string, List<string>> Lists = new Dictionary<string, List<string>>
            {
                ["assignees"] = new List<string>(),
                ["coowners"] = new List<string>(),
                ["deliverables"] = new List<string>(),
                ["contextobjects"] = new List<string>()
            };

            /// <summary>
            /// Filters of a task query: assignee, state, context object, synopsis; an absent
            /// filter lets every task through.
            /// </summary>
            public bool Matches(System.Collections.Specialized.NameValueCollection query)
            {
                Func<string, string, bool> same = (a, b) => string.Equals(a, b, StringComparison.OrdinalIgnoreCase);
                return (string.IsNullOrEmpty(query["assignee"]) || Lists["assignees"].Any(a => same(a, query["assignee"])))
                    && (string.IsNullOrEmpty(query["state"]) || same(State, query["state"]))
                    && (string.IsNullOrEmpty(query["context"]) || Lists["contextobjects"].Contains(query["context"]))
                    && (string.IsNullOrEmpty(query["synopsis"]) || same(Synopsis, query["synopsis"]));
            }

            public JObject ToJson()
            {
                var json = new JObject
                {
                    ["id"] = Id,
                    ["title"] = Title,
                    ["description"] = Description,
                    ["comments"] = Comments,
                    ["state"] = State,
                    ["synopsis"] = Synopsis,
                    ["owner"] = Owner
                };
                foreach (var list in Lists)
                    json[list.Key] = new JArray(list.Value);
                return json;
            }
        }

        #endregion
    }
}
