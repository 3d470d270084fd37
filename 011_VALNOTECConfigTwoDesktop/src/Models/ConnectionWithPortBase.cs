/*
 * An abstract connection base that adds a Port to the inherited connection members.
 */
using GaltaLio.Models;

namespace VALNOTEC.Config.Two.Desktop.Models
{
    public abstract class ConnectionWithPortBase : ConnectionBase
    {
        public Port Port { get; set; }
    }
}
