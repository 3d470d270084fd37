// Stands in for the vendor's web back end (HttpService: ReportIssue, Application/GetCurrentVersion,
// Application/DownloadVersion) and the OSM command service (OcsClient: POST api/v1/devices/commands/any
// and .../binary/any), on http://127.0.0.1:<port>/. Reports are kept as they were posted, with their
// attachments; the current version is the highest one published to it, downloaded by its id; device
// commands go to the Communicator of the panel with that serial number, which keeps what it was sent.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using OsmServerStandIn;

namespace BackendStandIn
{
    public class Backend : IDisposable
    {
        public class Version { public int Id; public string Number; public string FileName; public byte[] Data; }
        public class Report { public string Sender, Message; public Dictionary<string, byte[]> Attachments = new Dictionary<string, byte[]>(); }

        private readonly HttpListener _listener = new HttpListener();

        public string Url { get; }
        public List<Report> Reports { get; } = new List<Report>();
        public List<Version> Versions { get; } = new List<Version>();
        public Dictionary<string, Communicator> Devices { get; } = new Dictionary<string, Communicator>();

        public Backend(int port)
        {
            Url = $"http://127.0.0.1:{port}/";
            _listener.Prefixes.Add(Url);
            _listener.Start();
            new Thread(Listen) { IsBackground = true }.Start();
        }

        public Version Publish(string number, string fileName, byte[] data)
        {
            lock (Versions)
            {
                var version = new Version { Id = Versions.Count + 1, Number = number, FileName = fileName, Data = data };
                Versions.Add(version);
                return version;
            }
        }

        private void Listen()
        {
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try { context = _listener.GetContext(); }
                catch (Exception e) when (e is HttpListenerException || e is ObjectDisposedException || e is InvalidOperationException) { return; }
                try { Serve(context.Request, context.Response); }
                catch (Exception e) { Send(context.Response, 500, new { title = e.GetType().Name, detail = e.Message, status = 500 }); }
            }
        }

        private void Serve(HttpListenerRequest request, HttpListenerResponse response)
        {
            var path = request.Url.AbsolutePath.Trim('/');
            var body = new StreamReader(request.InputStream, Encoding.UTF8).ReadToEnd();
            if (request.HttpMethod == "POST" && path.EndsWith("ReportIssue"))
            {
                var json = JObject.Parse(body);
                var report = new Report { Sender = Field(json, "Sender"), Message = Field(json, "Message") };
                foreach (JObject attachment in json.GetValue("Attachments", StringComparison.OrdinalIgnoreCase) ?? new JArray())
                    report.Attachments[Field(attachment, "FileName")] = Convert.FromBase64String(Field(attachment, "Data") ?? "");
                lock (Reports) Reports.Add(report);
                Send(response, 200, null);
            }
            else if (path.EndsWith("Application/GetCurrentVersion"))
            {
                var current = Versions.OrderByDescending(v => new System.Version(v.Number)).FirstOrDefault();
                Send(response, current == null ? 404 : 200, current == null ? null : new { current.Id, current.Number });
            }
            else if (path.EndsWith("Application/DownloadVersion"))
            {
                var version = Versions.FirstOrDefault(v => v.Id.ToString() == request.QueryString["versionId"]);
                if (version == null)
                {
                    Send(response, 404, null);
                    return;
                }
                response.AddHeader("Content-Disposition", $"attachment; filename=\"{version.FileName}\"");
                response.ContentType = "application/octet-stream";
                response.OutputStream.Write(version.Data, 0, version.Data.Length);
                response.Close();
            }
            else if (request.HttpMethod == "POST" && (path.EndsWith("devices/commands/any") || path.EndsWith("devices/commands/binary/any")))
            {
                if (string.IsNullOrEmpty(request.Headers["authorization"]))
                {
                    Send(response, 401, new { title = "Unauthorized", detail = "no token", status = 401 });
                    return;
                }
                var json = JObject.Parse(body);
                if (!Devices.TryGetValue(Field(json, "SerialNumber") ?? "", out var device))
                {
                    Send(response, 404, new { title = "NoSuchDeviceException", detail = "device not connected", status = 404 });
                    return;
                }
                var command = Field(json, "Command") ?? "";
                var result = device.Execute(command);
                if (result == null && command.StartsWith("0x0002") || result == null && command.StartsWith("0x0006"))
                    Send(response, 200, new { Response = "", Status = "NOT SEND", Error = "DEV_LOCKED" });
                else if (result == null)
                    Send(response, 400, new { title = "CommandRefused", detail = command, status = 400 });
                else
                    Send(response, 200, new { Response = result, Status = "SEND", Error = "" });
            }
            else
            {
                Send(response, 404, null);
            }
        }

        // Clients name the fields in either case.
        private static string Field(JObject json, string name) => (string)json.GetValue(name, StringComparison.OrdinalIgnoreCase);

        private static void Send(HttpListenerResponse response, int status, object body)
        {
            response.StatusCode = status;
            var bytes = Encoding.UTF8.GetBytes(body == null ? "" : JsonConvert.SerializeObject(body));
            response.ContentType = "application/json";
            response.OutputStream.Write(bytes, 0, bytes.Length);
            response.Close();
        }

        public void Dispose() => _listener.Close();
    }
}
