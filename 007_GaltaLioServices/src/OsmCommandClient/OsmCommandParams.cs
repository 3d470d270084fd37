/*
 * Carries the header values each OSM command is built from: analyzer name, serial number, device
 * type, sequence number and device source. WithNextSq raises Sq on this same instance and returns
 * it, so every holder of the reference sees the new value. Clone gives an independent copy,
 * DeviceSrc included.
 */
using GaltaLio.Domain.Connection;

namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmCommandParams : OsmCommandParamsBase
    {

        public string SerialNumber { get; set; }

        public OsmDeviceType DeviceType { get; }

        public string DeviceSrc { get; private set; }

        public OsmCommandParams(string analyzerName, string serialNumber, OsmDeviceType deviceType, int sq = 0)
        {
            AnalyzerName = analyzerName;
            SerialNumber = serialNumber;
            DeviceType = deviceType;
            this.Sq = sq;
            DeviceSrc = "";
        }

        public void SetDeviceSrc(string deviceSrc)
        {
            DeviceSrc = deviceSrc;
        }

        public OsmCommandParams WithNextSq()
        {
            Sq++;
            return this;
        }

        public OsmCommandParams Clone()
        {
            OsmCommandParams p = new OsmCommandParams(AnalyzerName, SerialNumber, DeviceType, Sq);
            p.SetDeviceSrc(DeviceSrc);
            return p;
        }

    }
}
