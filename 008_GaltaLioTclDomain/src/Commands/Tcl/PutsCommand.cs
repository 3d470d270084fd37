/*
 * Emits a puts line that wraps the message in double quotes without escaping it.
 */
namespace GaltaLio.Tcl.Domain.Commands.Tcl
{
    public class PutsCommand : ITclCommand
    {
        public string Message { get; }

        public PutsCommand(string message)
        {
            Message = message;
        }
        
        public string ToTcl() => "puts \"" + Message + "\"\n";
    }
}
