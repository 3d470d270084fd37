// Stands in for the remote (OSM) server the program reaches over TCP (OsmCommandClient over NetConnectionTcp).
// It reads the "<xml_al>" stream of <packet> elements and answers each <msg> in a <packet> of its own:
// getConnectorsState lists the communicator's connector; initAuth/auth run the chap-md5 sign-in, checking
// MD5("analyzer:password:challenge") against the server's password (a wrong one gets challengeResult FAIL);
// while a password is set and the session is not signed in every other command is refused with error 010;
// queryDevices reports the one panel behind the communicator when asked for its serial number (any other is unknown);
// editDevice stores its access code and keys;
// getDeviceRecvBufferSize gives the communicator's receive buffer;
// sendAnyCommand/sendAnyCommandRaw pass the
// device command to the Communicator and return its answer.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace OsmServerStandIn
{
    public class OsmServer : IDisposable
    {
        private const string ConnectorName = "panel1";
        private readonly TcpListener _listener;
        private readonly Thread _thread;

        public Communicator Communicator { get; }
        public string Password { get; set; }
        public string DeviceType { get; set; }
        public string SerialNumber { get; set; }
        public string AccessCode { get; set; }
        public string Key { get; set; }
        public string SmsKey { get; set; }
        public int RecvBufferSize { get; set; } = 1024;
        public List<string> Received { get; } = new List<string>();

        public OsmServer(Communicator communicator, int port, string deviceType, string serialNumber, string accessCode)
        {
            Communicator = communicator;
            DeviceType = deviceType;
            SerialNumber = serialNumber;
            AccessCode = accessCode;
            _listener = new TcpListener(IPAddress.Loopback, port);
            _listener.Start();
            _thread = new Thread(Accept) { IsBackground = true };
            _thread.Start();
        }

        private void Accept()
        {
            try
            {
                while (true)
                {
                    var client = _listener.AcceptTcpClient();
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        private void Serve(TcpClient client)
        {
            var session = new Session();
            var text = new StringBuilder();
            var buffer = new byte[4096];
            using (client)
            {
                var stream = client.GetStream();
                try
                {
                    int n;
                    while ((n = stream.Read(buffer, 0, buffer.Length)) > 0)
                    {
                        text.Append(Encoding.UTF8.GetString(buffer, 0, n));
                        var s = text.ToString();
                        int start, end;
                        while ((start = s.IndexOf("<packet", StringComparison.Ordinal)) >= 0 && (end = s.IndexOf("</packet>", start, StringComparison.Ordinal)) >= 0)
                        {
                            var packet = XElement.Parse(s.Substring(start, end + 9 - start));
                            s = s.Substring(end + 9);
                            foreach (var msg in packet.Elements("msg"))
                            {
                                var reply = Answer(session, msg);
                                var answer = new XElement("packet", new XAttribute("sq", (string)packet.Attribute("sq")), new XAttribute("id", (string)packet.Attribute("id") ?? ""),
                                    new XAttribute("count", 1), new XAttribute("rep", 1), reply).ToString(SaveOptions.DisableFormatting);
                                var bytes = Encoding.UTF8.GetBytes(answer);
                                stream.Write(bytes, 0, bytes.Length);
                            }
                        }
                        text.Clear().Append(s);
                    }
                }
                catch (Exception e) when (e is System.IO.IOException || e is SocketException || e is ObjectDisposedException) { }
            }
        }

        private class Session
        {
            public byte[] Challenge;
            public bool SignedIn;
        }

        private XElement Answer(Session session, XElement msg)
        {
            var command = (string)msg.Attribute("command") ?? "";
            lock (Received) Received.Add(command + " " + (string)msg.Attribute("deviceCommand"));
            var reply = new XElement("msg", new XAttribute("sq", (string)msg.Attribute("sq")), new XAttribute("command", command));
            if (command == "initAuth")
            {
                session.Challenge = Guid.NewGuid().ToByteArray();
                reply.SetAttributeValue("challenge", "0x" + Hex(session.Challenge));
                return reply;
            }
            if (command == "auth")
            {
                var id = (string)msg.Parent.Attribute("id") ?? "";
                var expected = session.Challenge == null || Password == null ? null
                    : "0x" + Hex(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(id + ":" + Password + ":").Concat(session.Challenge).ToArray()));
                session.SignedIn = expected != null && string.Equals(expected, (string)msg.Attribute("challengeResponse"), StringComparison.OrdinalIgnoreCase);
                session.Challenge = null;
                reply.SetAttributeValue("challengeResult", session.SignedIn ? "OK" : "FAIL");
                return reply;
            }
            if (Password != null && !session.SignedIn)
                return Error(reply, "010", "authorization required");
            switch (command)
            {
                case "getConnectorsState":
                    reply.Add(new XElement("connector", new XAttribute("name", ConnectorName), new XAttribute("type", "tcp"), new XAttribute("state", "working")));
                    return reply;
                case "queryDevices":
                    if ((string)msg.Attribute("sn") != SerialNumber)
                        return Error(reply, "004", "unknown device");
                    reply.SetAttributeValue("command", "deviceEntry");
                    reply.SetAttributeValue("type", DeviceType);
                    reply.SetAttributeValue("sn", SerialNumber);
                    reply.SetAttributeValue("ac", AccessCode);
                    reply.SetAttributeValue("src", ConnectorName);
                    return reply;
                case "getDeviceRecvBufferSize":
                    reply.SetAttributeValue("size", RecvBufferSize);
                    return reply;
                case "editDevice":
                    AccessCode = (string)msg.Attribute("ac") ?? AccessCode;
                    Key = (string)msg.Attribute("key");
                    SmsKey = (string)msg.Attribute("SMSkey");
                    return reply;
                case "sendAnyCommand":
                case "sendAnyCommandRaw":
                    if ((string)msg.Attribute("sn") != SerialNumber || (string)msg.Attribute("src") != ConnectorName)
                        return Error(reply, "004", "unknown device");
                    var result = Communicator.Execute((string)msg.Attribute("deviceCommand") ?? "");
                    if (result == null)
                        return Error(reply, "002", "command refused");
                    reply.SetAttributeValue("sendAnyCommandResult", result);
                    return reply;
                default:
                    return Error(reply, "001", "unknown command");
            }
        }

        private static XElement Error(XElement reply, string code, string description)
        {
            reply.SetAttributeValue("errorCode", code);
            reply.SetAttributeValue("errorDesc", description);
            return reply;
        }

        private static string Hex(byte[] bytes) => string.Concat(bytes.Select(b => b.ToString("X2")));

        public void Dispose() => _listener.Stop();
    }
}
