/*
 * Presents a smart-home rule as a bindable list item that also implements ITclRule itself. Name
 * and DisplayName share one backing field, and each setter announces a change for the other, so
 * bindings to either stay in step. Equality compares the name and the action and event sequences.
 * Clone produces a new rule with deep-copied actions and events.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice
{
    public class SmartHomeRuleObservable : MvxNotifyPropertyChanged, IListItem, ITclRule
    {
        /// <summary>
        /// A new rule starts with the default rule name and empty action and event collections.
        /// </summary>
        public SmartHomeRuleObservable()
        {
            Name = Resource.NewRule;
            Actions = new ObservableCollection<TclAction>();
            Events = new ObservableCollection<TclEvent>();
        }

        /// <summary>
        /// Takes the rule's own Events and Actions sequence objects by reference. The observable
        /// lists stay null until something sets them, which SmartHomeRuleFactory.Get does for
        /// EventsObservable.
        /// </summary>
        public SmartHomeRuleObservable(ITclRule rule)
        {
            Name = rule.Name;
            Events = rule.Events;
            Actions = rule.Actions;
        }

        private string _name;

        public string Name
        {
            get => _name;
            set
            {
                SetProperty(ref _name, value);
                RaisePropertyChanged(() => DisplayName);
            }
        }

        public string DisplayName
        {
            get
            {
                // Falls back to the default rule name when the stored name is null or empty. For
                // example, a rule whose name is "" is shown as Resource.NewRule while Name still
                // returns "".
                if (!string.IsNullOrEmpty(_name))
                    return _name;

                return Resource.NewRule;
            }
            set
            {
                SetProperty(ref _name, value);
                RaisePropertyChanged(() => Name);
            }
        }

        private IEnumerable<TclEvent> _events;

        public IEnumerable<TclEvent> Events
        {
            get => _events;
            set => SetProperty(ref _events, value);
        }

        private IEnumerable<TclAction> _actions;

        public IEnumerable<TclAction> Actions
        {
            get => _actions;
            set => SetProperty(ref _actions, value);
        }

        private IEnumerable<SmartHomeActionObservable> _actionsObservable;

        public IEnumerable<SmartHomeActionObservable> ActionsObservable
        {
            get => _actionsObservable;
            set => SetProperty(ref _actionsObservable, value);
        }

        private IEnumerable<SmartHomeEventObservable> _eventsObservable;

        public IEnumerable<SmartHomeEventObservable> EventsObservable
        {
            get => _eventsObservable;
            set => SetProperty(ref _eventsObservable, value);
        }

        public string IconResourceName => "CalendarText";

        public override bool Equals(object obj)
        {
            var objAsRule = obj as ITclRule;
            return objAsRule != null && Equals(objAsRule);
        }

        /// <summary>
        /// Uses the non-short-circuit &amp; so all three checks always run. Names must match
        /// exactly by ordinal comparison, and DifferenceWith must yield nothing when the other
        /// rule's actions and events are compared against this rule's.
        /// </summary>
        public bool Equals(ITclRule other)
        {
            if (other == null) return false;
            
            return string.Equals(other.Name, Name, StringComparison.Ordinal)
                   & !other.Actions.DifferenceWith(Actions).Any()
                   & !other.Events.DifferenceWith(Events).Any();
        }

        /// <summary>
        /// The observable action and event lists are not copied, so a clone starts with both of
        /// them null.
        /// </summary>
        public object Clone() => new SmartHomeRuleObservable
        {
            Name = Name.StringClone(),
            DisplayName = DisplayName.StringClone(),
            Actions = Actions.Select(e => e.Clone() as TclAction).ToList(),
            Events = Events.Select(e => e.Clone() as TclEvent).ToList()
        };
    }
}
