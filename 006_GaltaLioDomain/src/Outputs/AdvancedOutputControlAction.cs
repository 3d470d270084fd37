/*
 * Actions an advanced output control can take, valued 0 to 3; DoNothing is pinned to 0, so it is
 * the enum's default value.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Outputs
{
    public enum AdvancedOutputControlAction
    {
        [Description("DoNothing")]
        DoNothing = 0,
        [Description("TurnOffOutput")]
        TurnOffOutput,
        [Description("TurnOnOutput")]
        TurnOnOutput,
        [Description("TurnOnOutputTemporarily")]
        TurnOnOutputTemporarily
    }
}
