/*
 * Emits a zw_temperature query line for the given node number, ended by a newline.
 */
namespace GaltaLio.Tcl.Domain.Commands.ZWave
{
    public class ZwTemperatureCommand : ITclCommand
    {
        public int Node { get; }

        public ZwTemperatureCommand(int node)
        {
            Node = node;
        }
        
        public string ToTcl() => $"zw_temperature {Node}\n";
    }
}
