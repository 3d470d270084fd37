/*
 * Renders a TclAction as text.
 */
using GaltaLio.Tcl.Domain.Actions;

namespace GaltaLio.Services
{
    public interface ISmartHomeService
    {
        string GetActionText(TclAction action);
    }
}
