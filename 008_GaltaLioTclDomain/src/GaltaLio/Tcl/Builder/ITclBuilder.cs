using System.Collections.Generic;
using System.Net.Http.Headers;
using GaltaLio.Tcl.Domain;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Commands;
using GaltaLio.Tcl.Domain.Events;

namespace GaltaLio.Tcl.Builder
{
    /// <summary>
    /// Every method except Build returns the builder so that calls can be chained.
    /// </summary>
    public interface ITclBuilder
    {
        /// <summary>
        /// Add command if-else for event into tcl content
        /// </summary>
        ITclBuilder ReactOnEvent(string zoneEvent, string tclContent);

        /// <summary>
        /// Add command if-else for multiple events into tcl content
        /// </summary>
        ITclBuilder ReactOnEvents(IEnumerable<TclEvent> zoneEvents, string tclContent);

        /// <summary>
        /// Add command to turn-on ZWave wallplug into tcl content
        /// </summary>
        ITclBuilder TurnOnWallplug(int node);
        
        /// <summary>
        /// Add command to turn-off ZWave wallplug into tcl content
        /// </summary>
        ITclBuilder TurnOffWallplug(int node);
        
        /// <summary>
        /// Add command to show message by puts-command into tcl content
        /// </summary>
        ITclBuilder Print(string content);
        
        /// <summary>
        /// Wrap all add command to Tcl-command by square bracket
        /// </summary>
        ITclBuilder WrapToCommand();

        /// <summary>
        /// Add command to request ZWave-node battery-state from ZW into tcl content
        /// </summary>
        ITclBuilder GetDeviceBatteryState(int node);

        /// <summary>
        /// Add command to request ZWave-node temperature from ZW into tcl content
        /// </summary>
        ITclBuilder GetDeviceTemperature(int node);

        /// <summary>
        /// Add command to set ZWave-node thermotat state by defined value into tcl content
        /// </summary>
        ITclBuilder SetThermostat(int node, int value);

        /// <summary>
        /// Add command to request ZWave-node thermotat state from ZW into tcl content
        /// </summary>
        ITclBuilder GetThermostat(int node);

        /// <summary>
        /// Add command to turn-off ZWave-node into tcl content
        /// </summary>
        ITclBuilder TurnOffDimmer(byte node);

        /// <summary>
        /// Add command to turn-on ZWave-node by defined level into tcl content
        /// </summary>
        ITclBuilder TurnOnDimmer(byte node, int? levelPercent);

        /// <summary>
        /// Appends content as is; the caller is responsible for valid Tcl and the separators around
        /// it.
        /// </summary>
        ITclBuilder AddRawTcl(string content);

        /// <summary>
        /// Adds a block that runs actions when the named scene is run.
        /// </summary>
        ITclBuilder AddScene(string name, string actions);

        /// <summary>
        /// Build tcl-script which contains all added commands
        /// </summary>
        string Build();

        /// <summary>
        /// Same as Build(), but the closing return command carries returnValue. That command is
        /// added only when the builder was created with ending commands.
        /// </summary>
        string Build(string returnValue);
    }
}
