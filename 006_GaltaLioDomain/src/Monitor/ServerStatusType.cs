/*
 * Disconnected is 0, and so the default value; Connected is 1.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Monitor
{
    public enum ServerStatusType
    {
        [Description("Disconnected")]
        Disconnected,
        [Description("Connected")]
        Connected,
    }
}
