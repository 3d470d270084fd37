/*
 * Remote controller button functions with explicit values 0 to 12, None being 0. Each member
 * carries a Description attribute, which mostly repeats the member name.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.RemoteController
{
    public enum RemoteControllerButtonType
    {
        [Description("None")]
        None = 0,
        [Description("Arm")]
        Arm = 1,
        [Description("Disarm")]
        Disarm = 2,
        [Description("Panic")]
        Panic = 3,
        /// <summary>
        /// This Description is MonitorEventEvent_KEYPAD_ALARM_SILENT rather than SilentPanic, so
        /// text looked up by description will not match the member name.
        /// </summary>
        [Description("MonitorEventEvent_KEYPAD_ALARM_SILENT")]
        SilentPanic = 4,
        [Description("Out1On")]
        Out1On = 5,
        [Description("Out2On")]
        Out2On = 6,
        [Description("Out3On")]
        Out3On = 7,
        [Description("Out1Off")]
        Out1Off = 8,
        [Description("Out2Off")]
        Out2Off = 9,
        [Description("Out3Off")]
        Out3Off = 10,
        [Description("Ambulance")]
        Ambulance = 11,
        [Description("ArmImmediately")]
        ArmImmediately = 12,
    }
}
