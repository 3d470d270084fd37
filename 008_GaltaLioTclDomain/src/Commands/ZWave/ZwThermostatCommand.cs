/*
 * Builds a zw_thermostat get or set line for a node; set appends Value, which callers assign after
 * construction.
 */
namespace GaltaLio.Tcl.Domain.Commands.ZWave
{
    public class ZwThermostatCommand : ITclCommand
    {
        public enum ZwThermostatCommandType
        {
            Get,
            Set
        }
        
        public static readonly string DefaultValue = "0";

        public ZwThermostatCommandType Type { get; }
        public int Node { get; }
        public string Value { get; set; }

        public ZwThermostatCommand(ZwThermostatCommandType type, int node)
        {
            Type = type;
            Node = node;
        }
        
        public string ToTcl()
        {
            // An out-of-range Type leaves this null, and ToTcl returns null.
            string command = null;
            switch (Type)
            {
                case ZwThermostatCommandType.Get:
                    command = $"zw_thermostat get {Node}\n";
                    break;
                case ZwThermostatCommandType.Set:
                    // Null or empty Value is replaced by DefaultValue; with node 7 and Value 215
                    // the line is zw_thermostat set 7 215.
                    command = $"zw_thermostat set {Node} {(string.IsNullOrEmpty(Value) ? DefaultValue : Value)}\n";
                    break;
            }
            return command;
        }
    }
}
