/*
 * Models an on/off switch action for a node; the text shows only the turn-on or turn-off resource
 * string, and equality and cloning use Node and TurnOn.
 */
using System.Text;
using GaltaLio.Resources;

namespace GaltaLio.Tcl.Domain.Actions.Types.ZWave
{
    public class ZWaveActionSwitch : TclActionZWave
    {
        public override TclActionType Type => TclActionType.Switch;
        public bool? TurnOn { get; set; }

        /// <summary>
        /// Returns an empty string when TurnOn is null.
        /// </summary>
        public override string GetActionText()
        {
            var result = new StringBuilder();
            if (TurnOn != null)
            {
                result.Append(TurnOn.Value ? Resource.TurnOn : Resource.TurnOff);
            }

            return result.ToString();
        }

        public override bool Equals(object obj) =>
            obj is ZWaveActionSwitch e && Equals(e);

        public bool Equals(ZWaveActionSwitch other) =>
            other != null && Node == other.Node && TurnOn == other.TurnOn;

        public override object Clone() => new ZWaveActionSwitch
        {
            Node = Node,
            TurnOn = TurnOn
        };
    }
}
