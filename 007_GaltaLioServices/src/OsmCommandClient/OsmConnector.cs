using System;
using GaltaLio.Services.OsmCommandClient;
using System.Xml.Serialization;

namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmConnector
    {

        [XmlAttribute]
        public string name;

        [XmlAttribute]
        public string type;
        
        [XmlAttribute]
        public string state;

        [XmlAttribute]
        public int messagesIn;

        [XmlAttribute]
        public int messagesOut;

        [XmlAttribute]
        public int bytesIn;

        [XmlAttribute]
        public int bytesOut;

        [XmlAttribute]
        public int connectionCount;

        [XmlAttribute]
        public int errorCount;


        public OsmConnector()
        {
            name = "";
            type = "";
            state = "";
            messagesIn = 0;
            messagesOut = 0;
            bytesIn = 0;
            bytesOut = 0;
            connectionCount = 0;
            errorCount = 0;            
        }



        /// <summary>
        /// Case-insensitive; a null type or state gives false, not an exception.
        /// </summary>
        public bool HasGsmModemWorking()
        {
            return (type != null && type.ToLower().Equals("gsm")) && (state != null && state.ToLower().Equals("working"));
        }
        

        /// <summary>
        /// The name must match exactly and case-sensitively, while the type is compared
        /// case-insensitively and must be TCP or UDP.
        /// </summary>
        public bool IsGprsConnectionWithDevice(string strSrc)
        {
            return (name != null && name.Equals(strSrc)) && (type != null && (type.ToLower().Equals("tcp") || type.ToLower().Equals("udp")));
        }
    }
}
