using System.Collections.Generic;
using System.IO;
using System.Xml;
using System.Xml.Serialization;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class OsmPacket
    {
        public OsmPacket()
        {
            sq = 1;
            id = "";
            // The parameterless constructor starts count at 1, but the params constructor starts
            // at 0; Add increments both.
            count = 1;
            rep = 1;
            MessageList = new List<OsmMessage>();
        }

        public OsmPacket(OsmCommandParamsBase commandParams)
        {
            sq = commandParams.Sq;
            id = commandParams.AnalyzerName;
            count = 0;
            rep = 1;
            MessageList = new List<OsmMessage>();
        }

        [XmlAttribute]
        public int sq;

        [XmlAttribute]
        public string id;

        [XmlAttribute]
        public int count;

        [XmlAttribute]
        public int rep;

        [XmlElement("msg")]
        public List<OsmMessage> MessageList { get; set; }

        [XmlIgnore]
        public OsmMessage msg
        {
            get
            {
                if (MessageList.Count > 0)
                {  // Take first message ...
                    return MessageList[0];
                }
                else
                {
                    // An empty packet returns a new empty message each time, so this getter never
                    // returns null.
                    return new OsmMessage(); // empty message
                }
            }
        }

        public OsmPacket Add(OsmMessage msg)
        {
            // Mutates the caller's message before copying it, so its Sq also changes to the
            // packet's sequence.
            msg.Sq = this.sq;
            // Adds a copy, so later changes to msg do not reach the packet.
            MessageList.Add(new OsmMessage(msg));
            count++;

            return this;
        }

        

        public override string ToString()
        {
            string str = "";
            if (msg != null)
            {
                str += "[" + msg.ToString() + "]";
            }
            else
            {
                str += "[]";
            }
            return str;
        }

        public string ToXML()
        {
            string xmlResult = "";
            XmlSerializerNamespaces ns = new XmlSerializerNamespaces();
            ns.Add("", "");
            XmlSerializer xs = new XmlSerializer(this.GetType());
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = false;
            xmlWriterSettings.OmitXmlDeclaration = true;
            using (StringWriter textWriter = new StringWriter())
            {
                using (XmlWriter xmlWriter = XmlWriter.Create(textWriter, xmlWriterSettings))
                {
                    xs.Serialize(xmlWriter, this, ns);
                    xmlResult += textWriter.ToString();
                }
            }
            return xmlResult;
        }
    }
}
