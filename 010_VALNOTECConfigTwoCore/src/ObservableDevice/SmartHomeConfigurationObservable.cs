/*
 * Editable smart-home configuration whose rule and scene sets start as empty observable
 * collections, so bound views see additions and removals; Version stays null until assigned.
 */
using GaltaLio.Tcl.Domain.Configuration;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Tcl.Domain.Scenes;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace VALNOTEC.Config.Two.Core.ObservableDevice
{
    public class SmartHomeConfigurationObservable : ISmartHomeConfiguration
    {
        public ICollection<ITclRule> Rules { get; set; }
        public ICollection<ITclScene> Scenes { get; set; }
        public string Version { get; set; }

        public SmartHomeConfigurationObservable()
        {
            Rules = new ObservableCollection<ITclRule>();
            Scenes = new ObservableCollection<ITclScene>();
        }
    }
}
