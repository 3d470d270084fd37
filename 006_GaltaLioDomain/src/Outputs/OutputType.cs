using System.ComponentModel;

namespace GaltaLio.Domain.Outputs
{
    /// <summary>
    /// Implicit values 0 to 8 follow declaration order; append new types only at the end.
    /// </summary>
    public enum OutputType
    {
        [Description("Unused")]
        Unused,
        [Description("Alarm")]
        Alarm,
        [Description("ArmedStatus")]
        ArmedStatus,
        [Description("PowerSupplyFault")]
        PowerSupplyFault,
        [Description("CommunicationLoss")]
        CommunicationLoss,
        [Description("GsmJammingIndicator")]
        GsmJammingIndicator,
        [Description("Chirp")]
        Chirp,
        [Description("AlarmAndChirp")]
        AlarmAndChirp,
        /// <summary>
        /// The description text differs from the member name Remote, so lookups by description use
        /// RemotelyControlled.
        /// </summary>
        [Description("RemotelyControlled")]
        Remote,
    }
}
