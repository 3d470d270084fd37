/*
 * Queries the detector list; secondPart switches the device command from CPGETDETECTORS to
 * CPGETDETECTORS2, the same text RemoteCommand_CpGetSirens sends.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    [System.Xml.Serialization.XmlRoot("packet")]
    public class RemoteCommand_CpGetDetectors : RemoteCommand_CpGetItems
    {
        public RemoteCommand_CpGetDetectors() : base()
        {
        }

        public RemoteCommand_CpGetDetectors(OsmCommandParams commandParams, bool secondPart = false) : base(commandParams)
        {
            DeviceCommand = (!secondPart) ? "CPGETDETECTORS" : "CPGETDETECTORS2";
        }
    }
}
