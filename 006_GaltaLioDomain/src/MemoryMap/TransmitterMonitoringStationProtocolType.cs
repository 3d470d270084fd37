/*
 * A byte parameter built with number 25 that views its byte as a MonitoringStationProtocolType
 * through unchecked casts in both directions.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;

namespace GaltaLio.Domain.MemoryMap
{
    public class TransmitterMonitoringStationProtocolType : ByteParam
    {
        public MonitoringStationProtocolType ProtocolType
        {
            get => (MonitoringStationProtocolType)Value;
            set => Value = (byte)value;
        }

        public TransmitterMonitoringStationProtocolType() : base(25)
        {
        }
    }
}
