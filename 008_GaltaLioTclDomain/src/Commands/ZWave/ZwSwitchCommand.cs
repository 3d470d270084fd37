/*
 * Builds a zw_switch get or set line for a node; unlike the other Zw command builders, its lines
 * end with CRLF.
 */
namespace GaltaLio.Tcl.Domain.Commands.ZWave
{
    public class ZwSwitchCommand : ITclCommand
    {
        public enum ZwSwitchCommandType
        {
            Get,
            Set
        }

        public static readonly string DefaultValue = "0";

        public ZwSwitchCommandType Type { get; }
        public int Node { get; }
        public string Value { get; set; }

        public ZwSwitchCommand(ZwSwitchCommandType type, int node)
        {
            Type = type;
            Node = node;
        }

        public string ToTcl()
        {
            string command = null;
            switch (Type)
            {
                case ZwSwitchCommandType.Get:
                    command = $"zw_switch get {Node}\r\n";
                    break;
                case ZwSwitchCommandType.Set:
                    // Null or empty Value becomes DefaultValue: node 3 with Value 255 yields
                    // zw_switch set 3 255, and without a value zw_switch set 3 0.
                    command = $"zw_switch set {Node} {(string.IsNullOrEmpty(Value) ? DefaultValue : Value)}\r\n";
                    break;
            }
            return command;
        }
    }
}
