using System.ComponentModel;

namespace GaltaLio.Domain.Outputs
{
    /// <summary>
    /// Implicit values follow declaration order, so the list position encodes the stored value.
    /// </summary>
    public enum ActiveOutputByInputStates
    {
        [Description("Unused")]
        Unused,
        [Description("Always")]
        Always,
        [Description("WhenNoNetwork")]
        WhenNoNetwork,
        [Description("WhenNetworkAvailable")]
        WhenNetworkAvailable,

        // The names other parts use for the members above.
        [Description("Unused")]
        NotUsed = Unused,
        [Description("Always")]
        Both = Always,
        [Description("Always")]
        NotarmedAndInputsStatusesChangedAndAlarmed = Always,
        [Description("WhenNetworkAvailable")]
        Active = WhenNetworkAvailable,
        [Description("WhenNetworkAvailable")]
        NotarmedAndInputsStatusesChanged = WhenNetworkAvailable,
        [Description("WhenNoNetwork")]
        Notactive = WhenNoNetwork,
        [Description("WhenNoNetwork")]
        ArmedAndPendingAndInputsStatusesChangedAndAlarmed = WhenNoNetwork
    }
}
