/*
 * Conditions under which an output is active, valued 0 to 3; each member's Description text
 * repeats its own name.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Outputs
{
    public enum ActiveOutputByInputStates
    {
        [Description("Unused")]
        Unused,
        [Description("Always")]
        Always,
        [Description("WhenNoNetwork")]
        WhenNoNetwork,
        [Description("WhenNetworkAvailable")]
        WhenNetworkAvailable
    }
}
