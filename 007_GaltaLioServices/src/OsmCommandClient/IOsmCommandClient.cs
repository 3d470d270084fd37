using System.Collections.Generic;
using GaltaLio.Domain.Snap.Packets;

namespace GaltaLio.Services.OsmCommandClient
{
    /// <summary>
    /// One session with a panel through the OSM relay, run by ThreadTask on a task of its own.
    /// </summary>
    public interface IOsmCommandClient
    {
        uint SmartDeviceSingleRead { get; set; }
        int? Mode { get; set; }
        ICollection<SectionValue> SmartDeviceSingleWrite { get; set; }
        bool AskForOsmData { get; set; }

        void ThreadTask(object state);

        void ThreadTaskStop();
    }
}
