/*
 * Emits return with the value in braces; a null value gives return {}.
 */
namespace GaltaLio.Tcl.Domain.Commands.Tcl
{
    public class ReturnCommand : ITclCommand
    {
        public string Value { get; set; }

        public ReturnCommand()
        {
        }
        
        public string ToTcl() => "return {" + (Value ?? string.Empty) + "}\r\n";
    }
}
