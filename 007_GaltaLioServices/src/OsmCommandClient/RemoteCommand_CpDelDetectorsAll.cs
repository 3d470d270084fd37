/*
 * Removes every detector from the device with CPDELDETECTORS=ALL; StepSendWirelessDetectors sends
 * it first, with a blocking send, before re-adding detectors.
 */
using System.Xml.Serialization;
using GaltaLio.Utils;

namespace GaltaLio.Services.OsmCommandClient
{
    [XmlRoot("packet")]
    public class RemoteCommand_CpDelDetectorsAll : OsmSendAnyCommand
    {
        public RemoteCommand_CpDelDetectorsAll() : base()
        {
        }

        public RemoteCommand_CpDelDetectorsAll(OsmCommandParams commandParams) : base(commandParams)
        {
            DeviceCommand = "CPDELDETECTORS=ALL";
        }
    }
}
