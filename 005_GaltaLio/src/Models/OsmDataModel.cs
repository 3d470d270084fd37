/*
 * Holds a device code, a serial number as text and an OSM device type.
 */
namespace GaltaLio.Models
{
    using GaltaLio.Domain.Connection;

    public class OsmDataModel
    {
        public string DeviceCode { get; set; }

        public string SerialNumber { get; set; }

        public OsmDeviceType Devicetype { get; set; }
    }
}
