/*
 * Models a multiswitch action on a node with an optional on/off flag and an optional level
 * percent, rendered as localized text and compared or copied field by field.
 */
using System.Text;
using GaltaLio.Resources;

namespace GaltaLio.Tcl.Domain.Actions.Types.ZWave
{
    public class ZWaveActionMultiswitch : TclActionZWave
    {
        public override TclActionType Type => TclActionType.Multiswitch;
        public bool? TurnOn { get; set; }
        public int? LevelPercent { get; set; }

        /// <summary>
        /// Unset fields are skipped, so both null gives an empty string; TurnOn true with
        /// LevelPercent 40 gives the turn-on line, a line break, then the template with {0}
        /// replaced by 40.
        /// </summary>
        public override string GetActionText()
        {
            var result = new StringBuilder();
            if (TurnOn != null)
            {
                result.AppendLine(TurnOn.Value ? Resource.TurnOn : Resource.TurnOff);
            }

            if (LevelPercent != null)
            {
                result.Append(Resource.ChangeDimmerLevelToTemplate.Replace("{0}", LevelPercent.Value.ToString()));
            }

            return result.ToString();
        }

        public override bool Equals(object obj) =>
            obj is ZWaveActionMultiswitch e && Equals(e);

        public bool Equals(ZWaveActionMultiswitch other) =>
            other != null && other.Node == Node && other.LevelPercent == LevelPercent && other.TurnOn == TurnOn;

        public override object Clone() => new ZWaveActionMultiswitch
        {
            Node = Node,
            TurnOn = TurnOn,
            LevelPercent = LevelPercent
        };
    }
}
