/*
 * Emits a zw_battery query line for the given node number, ended by a newline.
 */
namespace GaltaLio.Tcl.Domain.Commands.ZWave
{
    public class ZwBatteryCommand : ITclCommand
    {
        public int Node { get; }

        public ZwBatteryCommand(int node)
        {
            Node = node;
        }

        public string ToTcl() => $"zw_battery {Node}\n";
    }
}
