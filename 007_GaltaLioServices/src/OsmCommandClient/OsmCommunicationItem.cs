/*
 * Pairs an outgoing packet with the callbacks and response state that handle the device's answers
 * to it.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    internal class OsmCommunicationItem
    {
        public OsmPacket Packet { get; set; }

        public OsmResponseActions Actions { get; set; }

        public OsmCommunicationItem(OsmPacket packet, OsmResponseActions actions)
        {
            Packet = packet;
            Actions = actions;
        }
    }
}
