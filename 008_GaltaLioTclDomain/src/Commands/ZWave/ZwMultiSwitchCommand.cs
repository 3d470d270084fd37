/*
 * Builds a zw_multiswitch get or set line for a node; Value is used only by set and is assigned
 * after construction.
 */
namespace GaltaLio.Tcl.Domain.Commands.ZWave
{
    public class ZwMultiSwitchCommand : ITclCommand
    {
        public enum ZwMultiSwitchCommandType
        {
            Get,
            Set
        }
        
        public static readonly string DefaultValue = "0";

        public ZwMultiSwitchCommandType Type { get; }
        public int Node { get; }
        public string Value { get; set; }

        public ZwMultiSwitchCommand(ZwMultiSwitchCommandType type, int node)
        {
            Type = type;
            Node = node;
        }

        public string ToTcl()
        {
            // An out-of-range Type leaves this null.
            string command = null;
            switch (Type)
            {
                case ZwMultiSwitchCommandType.Get:
                    command = $"zw_multiswitch get {Node}\n";
                    break;
                case ZwMultiSwitchCommandType.Set:
                    // A null or empty Value falls back to DefaultValue, so set on node 5 with no
                    // value yields zw_multiswitch set 5 0.
                    command = $"zw_multiswitch set {Node} {(string.IsNullOrEmpty(Value) ? DefaultValue : Value)}\n";
                    break;
            }
            return command;
        }
    }
}
