using System;
using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("list")]
    public class OsmResponseList
    {

        [XmlElement("packet")]
        public List<OsmPacket> OsmPacketsList { get; set; }

        public OsmResponseList()
        {
            OsmPacketsList = new List<OsmPacket>();
        }

        public static OsmResponseList Deserialize(string xmlResponse)
        {
            XmlSerializer serializer = new XmlSerializer(typeof(OsmResponseList));
            // The reply can hold several packets without a root, so they are wrapped in a list
            // element.
            string xmlReceivedData = "<list>" + xmlResponse + "</list>";
            using (TextReader reader = new StringReader(xmlReceivedData))
            {
                try
                {
                    return (OsmResponseList)serializer.Deserialize(reader);
                }
                catch (Exception)
                {
                    // Any parse error returns an empty list, so callers cannot tell malformed XML
                    // from no packets.
                    return new OsmResponseList();
                }
            }
        }
    }
}
