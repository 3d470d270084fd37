/*
 * Declares an internal class that has no members, fields or behavior.
 */
namespace GaltaLio.Tcl.Domain.Commands.Cpx
{
    class CpxOutputCommand
    {
    }
}
