/*
 * Event with the CPX source that keeps the base Name and Detail and adds a stricter type check and
 * a copy that includes Text.
 */
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Events.Types
{
    public class CpxEvent : TclEvent, ITclSimpleEvent
    {
        public override TclEventSource Source => TclEventSource.CPX;

        public override bool Equals(object obj)
        {
            // Unlike the base, a non-CpxEvent never matches here, even with an equal source, name
            // and detail.
            return (obj is CpxEvent) && base.Equals(obj);
        }

        public override object Clone()
        {
            return new CpxEvent
            {
                Name = this.Name.StringClone(),
                Detail = this.Detail.StringClone(),
                Text = this.Text.StringClone()
            };
        }
    }
}
