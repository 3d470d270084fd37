/*
 * Wraps a rule in SmartHomeRuleObservable and replaces a null Events or EventsObservable with an
 * empty list, so callers can enumerate both without null checks. ActionsObservable is left as it
 * is.
 */
using System.Collections.Generic;
using GaltaLio.Tcl.Domain.Rules;

namespace VALNOTEC.Config.Two.Core.ObservableDevice
{
    public static class SmartHomeRuleFactory
    {
        public static SmartHomeRuleObservable Get(ITclRule rule)
        {
            var observable = new SmartHomeRuleObservable(rule);

            observable.Events = observable.Events ?? new List<GaltaLio.Tcl.Domain.Events.TclEvent>();
            observable.EventsObservable = observable.EventsObservable ?? new List<SmartHomeEventObservable>();

            return observable;
        }
    }
}
