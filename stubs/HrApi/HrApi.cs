// Stand-in for the HR REST API that Belrevex.HR.Core's HRConnector talks to: a small HTTP server on
// a loopback prefix, answering from a JSON data file of users, databases, companies, employees and
// applicants. Usage: HrApi.exe <data.json> <prefix, e.g. http://127.0.0.1:18080/>
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace HrApi
{
    public static class Program
    {
        private static JObject data;
        private static readonly Dictionary<string, DateTime> tokens = new Dictionary<string, DateTime>();

        public static void Main(string[] args)
        {
            data = JObject.Parse(File.ReadAllText(args[0]));
            var listener = new HttpListener();
            listener.Prefixes.Add(args[1]);
            listener.Start();
            Console.WriteLine("HR API stand-in listening on " + args[1]);
            while (true)
            {
                var context = listener.GetContext();
                try { Handle(context); }
                catch (Exception ex) { Send(context.Response, 500, JsonConvert.SerializeObject(new { Message = ex.Message, ExceptionType = ex.GetType().FullName })); }
            }
        }

        private static void Handle(HttpListenerContext context)
        {
            var request = context.Request;
            var response = context.Response;
            string path = request.Url.AbsolutePath.Trim('/').ToLowerInvariant();
            string method = request.HttpMethod;
            var database = ((JArray)data["Databases"]).FirstOrDefault(d => (string)d["Key"] == request.Headers["databasekey"]);

            // Open calls: no login needed.
            if (path == "base/getapitime" && method == "GET") { Send(response, 200, JsonConvert.SerializeObject(DateTime.Now.ToString("yyyy-MM-ddTHH:mm:ss"))); return; }
            if (path == "base/getversion" && method == "GET") { Send(response, 200, data["Version"].ToString()); return; }
            if (path == "base/getdatabases" && method == "GET")
            {
                Send(response, 200, new JArray(data["Databases"].Select(d => new JObject { ["Key"] = d["Key"], ["Name"] = d["Name"], ["Database"] = d["Database"], ["IsPKP"] = d["IsPKP"] })).ToString());
                return;
            }
            if (path == "intauth/auth" && method == "POST")
            {
                var form = ReadMultipart(request);
                string user, password;
                form.TryGetValue("username", out user);
                form.TryGetValue("password", out password);
                bool known = data["Users"].Any(u => (string)u["Username"] == user && (string)u["Password"] == password);
                if (!known || database == null) { Send(response, 401, JsonConvert.SerializeObject(new { Message = "Benutzername oder Kennwort ungültig." })); return; }
                string token = Guid.NewGuid().ToString("N");
                lock (tokens) tokens[token] = DateTime.Now;
                response.AppendHeader("Set-Cookie", "HR-Access-Token=" + token + "; path=/; HttpOnly");
                Send(response, 204, null);
                return;
            }

            // Everything else needs a valid, unexpired access token and a known database.
            var cookie = request.Cookies["HR-Access-Token"];
            DateTime issued;
            bool valid;
            lock (tokens) valid = cookie != null && tokens.TryGetValue(cookie.Value, out issued) && issued > DateTime.Now.AddMinutes(-(double)data["TokenMinutes"]);
            if (!valid) { Send(response, 401, JsonConvert.SerializeObject(new { Message = "Authorization has been denied for this request." })); return; }
            if (database == null) { Send(response, 400, JsonConvert.SerializeObject(new { Message = "Unbekannte Datenbank." })); return; }

            var q = request.QueryString;
            var companies = (JArray)database["Companies"];
            var employees = ((JArray)database["Employees"]).Cast<JObject>();
            switch (method + " " + path)
            {
                case "POST intauth/checkauth":
                    Send(response, 204, null);
                    return;
                case "GET company/getmandators":
                    Send(response, 200, companies.ToString());
                    return;
                case "GET company/getmandator":
                    var company = companies.FirstOrDefault(c => (string)c["MdNr"] == q["mdNr"]);
                    if (company == null) Send(response, 404, JsonConvert.SerializeObject(new { Message = "Mandant nicht gefunden." }));
                    else Send(response, 200, company.ToString());
                    return;
                case "GET staffmanager/getemployeelist":
                    Send(response, 200, new JArray(employees.Where(e => (string)e["MdNr"] == q["mdNr"]).Select(e => new JObject
                    {
                        ["EmployeeKey"] = Key(e, null),
                        ["MdNr"] = e["MdNr"],
                        ["AnNr"] = e["AnNr"],
                        ["Name"] = new JObject { ["Firstname"] = e["Person"]["Vorname"], ["Lastname"] = e["Person"]["Nachname"], ["Fullname"] = FullName(e) },
                        ["Entry"] = e["Eintritt"],
                        ["Exit"] = e["Austritt"],
                        ["Active"] = e["Austritt"].Type == JTokenType.Null || (DateTime)e["Austritt"] > DateTime.Now,
                    })).ToString());
                    return;
                case "GET management/getemployee":
                    var employee = employees.FirstOrDefault(e => (string)e["MdNr"] == q["mdNr"] && (string)e["AnNr"] == q["id"]);
                    if (employee == null) { Send(response, 404, JsonConvert.SerializeObject(new { Message = "Mitarbeiter nicht gefunden." })); return; }
                    var result = new JObject { ["Key"] = Key(employee, DateTime.Parse(q["fromDate"] ?? DateTime.Today.ToString("yyyy-MM-dd"))) };
                    foreach (string part in new[] { "Person", "Adresse", "Kontakt", "Identitaet", "Bankverbindung", "Schwerbehindertendaten" })
                        result[part] = employee[part];
                    Send(response, 200, result.ToString());
                    return;
                case "GET management/searchemployees":
                    var found = employees.Where(e => (string)e["MdNr"] == q["mdNr"]).Select(e => new JObject
                    {
                        ["MdNr"] = e["MdNr"],
                        ["AnNr"] = e["AnNr"],
                        ["Periode"] = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1),
                        ["Anzeigename"] = e["Person"]["Nachname"] + ", " + e["Person"]["Vorname"],
                        ["Vorname"] = e["Person"]["Vorname"],
                        ["Nachname"] = e["Person"]["Nachname"],
                        ["Geschlecht"] = e["Person"]["Geschlecht"],
                        ["Ersteintritt"] = e["Eintritt"],
                        ["Eintritt"] = e["Eintritt"],
                        ["Austritt"] = e["Austritt"],
                    }).ToList();
                    Send(response, 200, new JObject
                    {
                        ["Results"] = new JArray(found),
                        ["Search"] = new JObject { ["Expression"] = null, ["PageNumber"] = 1, ["PageSize"] = found.Count },
                        ["TotalCount"] = found.Count,
                        ["UnfilteredTotalCount"] = employees.Count(),
                    }.ToString());
                    return;
                case "POST management/searchapplicants":
                    int offset = int.Parse(q["offset"] ?? "0"), count = int.Parse(q["count"] ?? "25");
                    string search = q["searchValue"] ?? "";
                    var page = database["Applicants"].Where(a => ((string)a["Name"]["Fullname"]).IndexOf(search, StringComparison.OrdinalIgnoreCase) >= 0).Skip(offset).Take(count);
                    Send(response, 200, new JArray(page).ToString());
                    return;
            }
            Send(response, 404, JsonConvert.SerializeObject(new { Message = "No HTTP resource was found that matches the request URI." }));
        }

        private static JObject Key(JObject employee, DateTime? date)
        {
            var key = new JObject { ["MdNr"] = employee["MdNr"], ["AnNr"] = employee["AnNr"], ["CombinedKey"] = employee["MdNr"] + "_" + employee["AnNr"], ["IsEmpty"] = false };
            if (date.HasValue) key.AddFirst(new JProperty("Date", date.Value));
            return key;
        }

        private static string FullName(JToken employee)
        {
            var person = employee["Person"];
            return string.Join(" ", new[] { (string)person["Vorname"], (string)person["Vorsatzworte"], (string)person["Nachname"], (string)person["Namenszusatz"] }.Where(s => !string.IsNullOrEmpty(s)));
        }

        private static Dictionary<string, string> ReadMultipart(HttpListenerRequest request)
        {
            var values = new Dictionary<string, string>();
            string body;
            using (var reader = new StreamReader(request.InputStream, Encoding.UTF8)) body = reader.ReadToEnd();
            string type = request.ContentType ?? "";
            int b = type.IndexOf("boundary=", StringComparison.OrdinalIgnoreCase);
            if (b < 0) return values;
            string boundary = "--" + type.Substring(b + 9).Trim('"');
            foreach (string part in body.Split(new[] { boundary }, StringSplitOptions.None))
            {
                int split = part.IndexOf("\r\n\r\n", StringComparison.Ordinal);
                int n = part.IndexOf("name=\"", StringComparison.Ordinal);
                if (split < 0 || n < 0 || n > split) continue;
                string name = part.Substring(n + 6, part.IndexOf('"', n + 6) - n - 6);
                string value = part.Substring(split + 4);
                values[name] = value.EndsWith("\r\n") ? value.Substring(0, value.Length - 2) : value;
            }
            return values;
        }

        private static void Send(HttpListenerResponse response, int status, string json)
        {
            response.StatusCode = status;
            if (json != null)
            {
                byte[] bytes = Encoding.UTF8.GetBytes(json);
                response.ContentType = "application/json; charset=utf-8";
                response.ContentLength64 = bytes.Length;
                response.OutputStream.Write(bytes, 0, bytes.Length);
            }
            response.Close();
        }
    }
}
