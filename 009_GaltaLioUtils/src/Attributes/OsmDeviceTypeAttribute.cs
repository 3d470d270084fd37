using System;

namespace GaltaLio.Utils.Attributes
{
    /// <summary>
    /// The device type name the OSM server uses for an enum member; read by Functions.GetOsmDeviceType.
    /// </summary>
    [AttributeUsage(AttributeTargets.Field)]
    public class OsmDeviceTypeAttribute : Attribute
    {
        public string Name { get; }

        public OsmDeviceTypeAttribute(string name)
        {
            Name = name;
        }
    }
}
