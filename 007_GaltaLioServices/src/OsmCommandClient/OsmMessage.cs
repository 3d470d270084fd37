using GaltaLio.Services.OsmCommandClient;
using GaltaLio.Utils;
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("msg")]
    public class OsmMessage
    {
        public OsmMessage()
        {
            Initialize();
        }

        public OsmMessage(OsmCommandParams commandParams)
        {
            Initialize();
            // Sq is overwritten again when the message is added to a packet.
            Sq = commandParams.Sq;
            Sn = commandParams.SerialNumber;
            Src = commandParams.DeviceSrc;
            Type = commandParams.DeviceType.GetOsmDeviceType();
            // Requests always use the write timeout; the read, reset and history values are not
            // applied here.
            Ttl = TTL_WRITE.ToString();
        }

        /// <summary>
        /// Copies only references. Error and Cipher are not copied, and the connector list is
        /// shared with the source.
        /// </summary>
        public OsmMessage(OsmMessage msg)
        {
            this.Sq = msg.Sq;
            this.Command = msg.Command;
            this.Type = msg.Type;
            this.Sn = msg.Sn;
            this.Protocol = msg.Protocol;
            this.Challenge = msg.Challenge;
            this.ChallengeResponse = msg.ChallengeResponse;
            this.ChallengeResult = msg.ChallengeResult;
            this.DeviceCommand = msg.DeviceCommand;
            this.SendAnyCommand = msg.SendAnyCommand;
            this.SendAnyCommandResult = msg.SendAnyCommandResult;
            this.Size = msg.Size;
            this.Ttl = msg.Ttl;
            this.Src = msg.Src;
            this.Phone = msg.Phone;
            this.Schema = msg.Schema;
            this.Status = msg.Status;
            this.Response = msg.Response;
            this.Key = msg.Key;
            this.SMSkey = msg.SMSkey;
            this.ErrorCode = msg.ErrorCode;
            this.ErrorDesc = msg.ErrorDesc;
            this.OsmCommandError = msg.OsmCommandError;
            this.ErrorMessage = msg.ErrorMessage;
            this.Ac = msg.Ac;
            this.Connectors = msg.Connectors;
            this.ConnectTime = msg.ConnectTime;
            this.Data = msg.Data;
        }

        void Initialize()
        {
            Command = string.Empty;
            OsmCommandError = OsmCommandError.None;
            Connectors = new List<OsmConnector>();
        }

        [XmlAttribute("sq")]
        public int Sq { get; set; }

        [XmlAttribute("command")]
        public string Command { get; set; }

        [XmlAttribute("type")]
        public string Type { get; set; }

        [XmlAttribute("sn")]
        public string Sn { get; set; }

        [XmlAttribute("protocol")]
        public string Protocol { get; set; }

        [XmlAttribute("challenge")]
        public string Challenge { get; set; }

        [XmlAttribute("data")]
        public string Data { get; set; }

        [XmlAttribute("challengeResponse")]
        public string ChallengeResponse { get; set; }

        [XmlAttribute("challengeResult")]
        public string ChallengeResult { get; set; }

        [XmlAttribute("deviceCommand")]
        public string DeviceCommand { get; set; }

        [XmlAttribute("sendAnyCommand")]
        public string SendAnyCommand { get; set; }

        [XmlAttribute("sendAnyCommandResult")]
        public string SendAnyCommandResult { get; set; }

        [XmlAttribute("ttl")]
        public string Ttl { get; set; }

        [XmlAttribute("src")]
        public string Src { get; set; }

        [XmlAttribute("size")]
        public string Size { get; set; }

        [XmlAttribute("phone")]
        public string Phone { get; set; }

        [XmlAttribute("schema")]
        public string Schema { get; set; }

        [XmlAttribute("status")]
        public string Status { get; set; }

        [XmlAttribute("response")]
        public string Response { get; set; }

        [XmlAttribute("key")]
        public string Key { get; set; }

        [XmlAttribute("SMSkey")]
        public string SMSkey { get; set; }

        [XmlAttribute("error")]
        public string Error { get; set; }

        [XmlAttribute("errorCode")]
        public string ErrorCode { get; set; }

        [XmlAttribute("errorDesc")]
        public string ErrorDesc { get; set; }

        [XmlAttribute("ac")]
        public string Ac { get; set; }

        [XmlAttribute("connectTime")]
        public string ConnectTime { get; set; }

        [XmlAttribute("cipher")]
        public string Cipher { get; set; }

        [XmlElement("connector")]
        public List<OsmConnector> Connectors { get; set; }

        [XmlIgnore]
        public OsmCommandError OsmCommandError { get; set; }

        [XmlIgnore]
        public string ErrorMessage { get; set; }

        public OsmHexCommand GetAnyCommandResult()
        {
            return GetAnyCommand(this.SendAnyCommandResult);
        }

        public static OsmHexCommand GetAnyCommand(string anyCommandResult)
        {
            OsmHexCommand any = new OsmHexCommand();
            byte command = 0;

            // The layout is 4 skipped characters, 2 hex command digits, 8 hex begin, 8 hex end,
            // then data. 22 characters is the minimum with no data.
            if (anyCommandResult != null && anyCommandResult.Length >= 22)
            {
                command = anyCommandResult.Substring(4, 2).HexToByte();
                string strHexBytes = anyCommandResult.Substring(6);
                uint iBegin = strHexBytes.Substring(0, 8).HexToUInt();
                uint iEnd = strHexBytes.Substring(8, 8).HexToUInt();
                byte[] rcvbytes = strHexBytes.Substring(16).HexToByteArray(false);
                // Data is accepted when empty or exactly end minus begin bytes long; for example
                // begin 0x10 and end 0x30 needs 32 bytes. A wrong length leaves the result without
                // a command.
                if (rcvbytes.Length == 0 || rcvbytes.Length == (iEnd - iBegin))
                {
                    any.command = command;
                    any.iBegin = iBegin;
                    any.iEnd = iEnd;
                    any.bytes = rcvbytes;
                }
            }

            // A zero command, whether too short, mismatched or really 0, always gives an empty
            // range and an empty byte array.
            if (command == 0)
            {
                any.iBegin = 0;
                any.iEnd = 0;
                any.bytes = new byte[0];
            }

            return any;
        }

        public string GetResult(OsmMessage msgSent)
        {
            string strResult = this.SendAnyCommandResult;
            if (msgSent is OsmSendAnyCommand)
            {
                // A result that does not echo the sent command is treated as no answer. A null
                // result throws here.
                if (!strResult.StartsWith((msgSent as OsmSendAnyCommand).DeviceCommand))
                    strResult = "";
            }
            return strResult;
        }

        public override string ToString()
        {
            return Command + " (sq:" + Sq.ToString() + ")";
        }

        public string ToXML()
        {
            string xmlResult = "";
            // The empty qualified name stops the xsi and xsd namespace declarations from being
            // written.
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces(new XmlQualifiedName[] { XmlQualifiedName.Empty });
            XmlSerializer xs = new XmlSerializer(this.GetType());
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = false;
            xmlWriterSettings.OmitXmlDeclaration = true;
            using (StringWriter textWriter = new StringWriter())
            {
                using (XmlWriter xmlWriter = XmlWriter.Create(textWriter, xmlWriterSettings))
                {
                    xs.Serialize(xmlWriter, this, ns);
                    // The text is read inside the XmlWriter block, before disposal flushes it, so
                    // any output still buffered may be missing.
                    xmlResult += textWriter.ToString();
                }
            }
            return xmlResult;
        }

        public static bool CompareType(string type0, string type1)
        {
            // cp y gd son "compatibles"
            return type0.Equals(type1) ||
                (type0.Equals("cp") && type1.Equals("gd")) ||
                (type0.Equals("gd") && type1.Equals("cp"));
        }

        public static int TTL_READ = 45;

        public static int TTL_WRITE = 45;

        public static int TTL_RESET = 45;

        public static int TTL_HIST = 90;
    }
}
