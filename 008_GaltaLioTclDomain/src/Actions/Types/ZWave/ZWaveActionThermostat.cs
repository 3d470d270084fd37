/*
 * Models a thermostat action that sets a temperature on a node, rendering it as localized text and
 * comparing or copying Node and Temperature.
 */
using System.Globalization;
using System.Text;
using GaltaLio.Resources;

namespace GaltaLio.Tcl.Domain.Actions.Types.ZWave
{
    public class ZWaveActionThermostat : TclActionZWave
    {
        public override TclActionType Type => TclActionType.Thermostat;
        public int? Temperature { get; set; }

        public override string GetActionText()
        {
            var result = new StringBuilder();
            if (Temperature != null)
            {
                // Temperature is scaled by 0.1 and printed with one decimal under en-US
                // formatting, so the separator is always a dot: 215 becomes 21.5.
                result.Append(Resource.SetTemperaturToTemplate.Replace("{0}", (Temperature.Value * 0.1).ToString("F1", new CultureInfo("en-US"))));
            }

            return result.ToString();
        }

        public override bool Equals(object obj) =>
            obj is ZWaveActionThermostat e && Equals(e);

        public bool Equals(ZWaveActionThermostat other) =>
            other != null && other.Node == Node && other.Temperature == Temperature;

        public override object Clone() => new ZWaveActionThermostat
        {
            Node = Node,
            Temperature = Temperature
        };
    }
}
