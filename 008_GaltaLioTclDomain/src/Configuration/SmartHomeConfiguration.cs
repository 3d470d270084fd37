/*
 * Holds a smart-home configuration of rules and scenes with a version string; the constructor
 * starts both collections as empty lists, and static properties give the current and debug version
 * strings.
 */
using System.Collections.Generic;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Tcl.Domain.Scenes;

namespace GaltaLio.Tcl.Domain.Configuration
{
    public class SmartHomeConfiguration : ISmartHomeConfiguration
    {
        public static string CurrentVersion => "1.0.0";

        public static string DebugVersion => "0.0.0";

        public ICollection<ITclRule> Rules { get; set; }
        public ICollection<ITclScene> Scenes { get; set; }
        public string Version { get; set; }

        public SmartHomeConfiguration()
        {
            Rules = new List<ITclRule>();
            Scenes = new List<ITclScene>();
        }
    }
}
