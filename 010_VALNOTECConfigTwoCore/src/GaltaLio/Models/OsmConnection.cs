/*
 * Model of an OSM server connection. The constructor sets its Type and a ModelGroup whose id is
 * the enum's integer value, which ConnectionBase.Equals compares along with Id.
 */
using GaltaLio.Domain.Connection;
using GaltaLio.Interfaces;
using GaltaLio.Utils;

namespace GaltaLio.Models
{
    public class OsmConnection : ConnectionBase
    {
        public string IP { get; set; }

        public string Port { get; set; }

        public string AnalyzerName { get; set; }

        public OsmConnection()
        {
            Type = ConnectionType.OsmServer;
            Group = new ModelGroup
            {
                GroupId = (int)Type,
                GroupTitle = Functions.EnumDescriptionToString(Type)
            };
        }

        public override string ToString()
        {
            return IP + ":" + Port + " " + AnalyzerName;
        }

        /// <summary>
        /// The clone keeps Id and IsSelected, and the constructor rebuilds the same group, so the
        /// clone compares equal to the original.
        /// </summary>
        public override object Clone()
        {
            return new OsmConnection
            {
                AnalyzerName = Functions.StringClone(AnalyzerName, false),
                IP = Functions.StringClone(IP, false),
                Name = Functions.StringClone(Name, false),
                Port = Functions.StringClone(Port, false),
                Id = Id,
                IsSelected = IsSelected
            };
        }
    }
}
