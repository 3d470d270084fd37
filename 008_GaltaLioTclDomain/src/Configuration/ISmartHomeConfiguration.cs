/*
 * A smart-home configuration: a version string plus settable collections of rules and scenes.
 */
using System.Collections.Generic;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Tcl.Domain.Scenes;

namespace GaltaLio.Tcl.Domain.Configuration
{
    public interface ISmartHomeConfiguration
    {
        string Version { get; set; }

        ICollection<ITclRule> Rules { get; set; }

        ICollection<ITclScene> Scenes { get; set; }
    }
}
