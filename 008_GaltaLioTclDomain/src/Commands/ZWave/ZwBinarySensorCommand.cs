/*
 * Builds a zw_binary_sensor line for a node, choosing the get, get_alarm or get_tamper subcommand
 * from the command type given at construction.
 */
namespace GaltaLio.Tcl.Domain.Commands.ZWave
{
    public class ZwBinarySensorCommand : ITclCommand
    {
        public enum ZwBinarySensorCommandType
        {
            Get,
            GetAlarm,
            GetTamper
        }
        
        public ZwBinarySensorCommandType Type { get; }
        public int Node { get; }

        public ZwBinarySensorCommand(ZwBinarySensorCommandType type, int node)
        {
            Type = type;
            Node = node;
        }
        
        public string ToTcl()
        {
            // Stays null when Type holds a value outside the three enum members, such as a cast
            // integer, so ToTcl then returns null.
            string command = null;
            switch (Type)
            {
                case ZwBinarySensorCommandType.Get:
                    command = $"zw_binary_sensor get {Node}\n";
                    break;
                case ZwBinarySensorCommandType.GetTamper:
                    command = $"zw_binary_sensor get_tamper {Node}\n";
                    break;
                case ZwBinarySensorCommandType.GetAlarm:
                    command = $"zw_binary_sensor get_alarm {Node}\n";
                    break;
            }
            return command;
        }
    }
}
