/*
 * Pending communications keyed by sequence number; Add locks the pool and, like Dictionary.Add,
 * throws if that number is already present.
 */
using System.Collections.Generic;

namespace GaltaLio.Services.OsmCommandClient
{
    internal class OsmCommunicationPool : Dictionary<int, OsmCommunicationItem>
    {
        public void Add(int sq, OsmPacket packet, OsmResponseActions actions)
        {
            lock (this)
            {
                Add(sq, new OsmCommunicationItem(packet, actions));
            }
        }

    }

}
