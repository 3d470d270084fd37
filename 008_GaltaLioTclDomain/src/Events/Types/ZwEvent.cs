/*
 * Base for ZW-source events; subclasses must implement MatchTo, and equality requires both objects
 * to be ZwEvent.
 */
namespace GaltaLio.Tcl.Domain.Events.Types
{
    public abstract class ZwEvent : TclEvent
    {
        public abstract void MatchTo(ZwEvent other);

        public override TclEventSource Source => TclEventSource.ZW;

        public override bool Equals(object obj) => obj is ZwEvent && base.Equals(obj);
    }
}
