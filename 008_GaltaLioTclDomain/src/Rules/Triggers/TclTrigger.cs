/*
 * Declares a trigger class that adds no members of its own.
 */
namespace GaltaLio.Tcl.Domain.Rules.Triggers
{
    public class TclTrigger : ITclTrigger
    {

    }
}
