/*
 * Names the kinds of connection. Each of the first six members carries Description text equal to
 * its own name.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Connection
{
    public enum ConnectionType
    {
        [Description("SpProg")]
        SpProg,
        [Description("GdProg")]
        GdProg,
        [Description("MiniProg")]
        MiniProg,
        [Description("OsmServer")]
        OsmServer,
        [Description("LxProg")]
        LxProg,
        [Description("Modem")]
        Modem,
        /// <summary>
        /// None takes the implicit value 6, so the explicit numbers from 7 continue without a gap.
        /// </summary>
        None,

        // Members that no name above stands for.
        Direct = 7,
        Bluetooth = 8,
        Ethernet = 9,
        Cable = 10,
        F4 = 11,
        WiredCoordinator = 12,
        NoteCNXSerialPort = 13
    }
}
