/*
 * Emits a set line assigning the value text to the variable name, ending with CRLF.
 */
namespace GaltaLio.Tcl.Domain.Commands.Tcl
{
    public class SetCommand : ITclCommand
    {
        public string VarName { get; }
        public string Value { get; }

        public SetCommand(string varName, string value)
        {
            VarName = varName;
            Value = value;
        }

        public string ToTcl() => "set " + VarName + " " + Value + "\r\n";
    }
}
