/*
 * Declares an internal class that has no members, fields or behavior.
 */
namespace GaltaLio.Tcl.Domain.Commands.Tcl
{
    class SubstCommand
    {
    }
}
