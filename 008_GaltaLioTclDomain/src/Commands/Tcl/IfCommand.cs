/*
 * Renders an if statement whose body lines are each indented by one tab.
 */
namespace GaltaLio.Tcl.Domain.Commands.Tcl
{
    public class IfCommand : ITclCommand
    {
        public string Expression { get; }
        public string Body { get; }

        public IfCommand(string expression, string body)
        {
            Expression = expression;
            Body = body;
        }
        
        public string ToTcl()
        {
            // Example: body "a\nb\n" becomes "a\n\tb\n\t", Trim drops the trailing tab and
            // newline, and the leading tab gives "\ta\n\tb".
            var body = "\t" + Body.Replace("\n", "\n\t").Trim() + "\r\n";

            return "if {" + Expression + "} {\r\n" + body + "}\r\n";
        }
    }
}
