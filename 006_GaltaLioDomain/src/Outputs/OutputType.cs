/*
 * Output functions, valued 0 for Unused through 8 for Remote, then explicitly 9 to 23. Only the
 * members up to Remote carry Description attributes.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Outputs
{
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
        /// The Description here is RemotelyControlled, so text looked up by description differs
        /// from the member name Remote.
        /// </summary>
        [Description("RemotelyControlled")]
        Remote,

        // Members that no name above stands for.
        DoorbellOutput = 9,
        /// <summary>
        /// From DoorbellOutput (9) on, each value is written out explicitly, and none of these
        /// members has a Description attribute.
        /// </summary>
        Fire = 10,
        GoToAlarmOnCentralStation = 11,
        GoToAlarmOnEmergency = 12,
        Bell = 13,
        Siren = 14,
        Flash = 15,
        Disarm = 16,
        Strobe = 17,
        SimpleOutput = 18,
        MenuSelect = 19,
        HomeScreen = 20,
        GoToDuress = 21,
        AlarmSilence = 22,
        ArmDevice = 23
    }
}
