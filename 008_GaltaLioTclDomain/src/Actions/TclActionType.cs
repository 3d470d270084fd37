/*
 * Kinds of action; the JSON converter chooses a subclass by this value.
 */
using GaltaLio.Tcl.Domain.Actions.Types;

namespace GaltaLio.Tcl.Domain.Actions
{
    public enum TclActionType
    {
        Switch,
        Multiswitch,
        Thermostat, 
        Sleep
    }
}
