/*
 * Thermostat-mode event for a node holding one integer Value; the nested Mode enum names the
 * values 0, 1 and 2, each with a Description key string.
 */
using System;
using System.ComponentModel;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Domain.Events.Types.Zw
{
    public class ThermostatModeEvent : ZwEvent, ITclEqualEvent
    {
        public override string Name => "THERMOSTAT_MODE";
        public int Value { get; set; }


        /// <summary>
        /// Value is a plain int, so codes outside 0 to 2 are stored without being checked against
        /// this enum.
        /// </summary>
        public enum Mode
        {
            [Description("ThermostatMode_Off")]
            OFF = 0,

            [Description("ThermostatMode_Heat")]
            HEAT = 1,

            [Description("ThermostatMode_ManufacturerSpecific")]
            MANUFACTURER_SPECIFIC = 2
        }

        public ThermostatModeEvent(int nodeId)
        {
            Detail = nodeId.ToString();
        }

        /// <summary>
        /// other must be a ThermostatModeEvent, or the cast throws.
        /// </summary>
        public override void MatchTo(ZwEvent other)
        {
            Value = ((ThermostatModeEvent)other).Value;
            Detail = other.Detail;
        }

        public override object Clone() => new ThermostatModeEvent(Convert.ToInt32(Detail))
        {
            Name = Name.StringClone(),
            Detail = Detail.StringClone(),
            Text = Text.StringClone(),
            Value = Value
        };
    }
}
