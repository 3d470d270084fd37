/*
 * Emits an == expression line joining every given value with spaces, and exposes "1" and "0" as
 * the true and false strings.
 */
namespace GaltaLio.Tcl.Domain.Commands.Tcl.Operations
{
    public class EqualCommand : ITclCommand
    {
        public static readonly string TrueValue = "1";
        public static readonly string FalseValue = "0";

        public string[] Values { get; }

        public EqualCommand(params string[] values)
        {
            Values = values;
        }

        public string ToTcl() => "== " + string.Join(" ", Values) + "\n";
    }
}
