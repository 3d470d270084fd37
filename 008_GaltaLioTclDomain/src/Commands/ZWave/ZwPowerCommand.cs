/*
 * Emits a zw_power query line for the node number, ended by a newline.
 */
namespace GaltaLio.Tcl.Domain.Commands.ZWave
{
    public class ZwPowerCommand : ITclCommand
    {
        public int Node { get; }

        public ZwPowerCommand(int node)
        {
            Node = node;
        }

        public string ToTcl() => $"zw_power {Node}\n";
    }
}
