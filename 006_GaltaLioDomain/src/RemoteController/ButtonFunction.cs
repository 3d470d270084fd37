/*
 * Fixed set of remote-controller button actions. Each action is a `UniversalValue` that pairs a
 * numeric code with a localized label. The codes are not contiguous: the four output-on actions
 * use 5, 6, 7 and 14, the output-off actions use 8, 9, 10 and 34, and the newer arm modes use 47
 * and 48.
 */
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace GaltaLio.Domain.RemoteController
{
    public class ButtonFunction : UniversalValuesList
    {
        /// <summary>
        /// Unassigned buttons use `Nop`, code 0. This is a getter, so it reads the field each time
        /// it is called.
        /// </summary>
        public static UniversalValue DefaultValue { get { return Nop; } }

        public static UniversalValue Nop = new UniversalValue(0, Resource.None);
        public static UniversalValue Arm = new UniversalValue(1, Resource.Arm);
        public static UniversalValue Disarm = new UniversalValue(2, Resource.Disarm);
        public static UniversalValue Alarm = new UniversalValue(3, Resource.Alarm);
        public static UniversalValue SilentAlarm = new UniversalValue(4, Resource.MonitorEventEvent_KEYPAD_ALARM_SILENT);
        /// <summary>
        /// The four output actions share one template resource and differ by the third argument, 1
        /// to 4, and by a distinct key string.
        /// </summary>
        public static UniversalValue Out1On = new UniversalValue(5, Resource.ButtonOutOnTemplate, 1, "Out1On");
        public static UniversalValue Out2On = new UniversalValue(6, Resource.ButtonOutOnTemplate, 2, "Out2On");
        public static UniversalValue Out3On = new UniversalValue(7, Resource.ButtonOutOnTemplate, 3, "Out3On");
        public static UniversalValue Out4On = new UniversalValue(14, Resource.ButtonOutOnTemplate, 4, "Out4On");
        public static UniversalValue Out1Off = new UniversalValue(8, Resource.ButtonOutOffTemplate, 1, "Out1Off");
        public static UniversalValue Out2Off = new UniversalValue(9, Resource.ButtonOutOffTemplate, 2, "Out2Off");
        public static UniversalValue Out3Off = new UniversalValue(10, Resource.ButtonOutOffTemplate, 3, "Out3Off");
        public static UniversalValue Out4Off = new UniversalValue(34, Resource.ButtonOutOffTemplate, 4, "Out4Off");
        public static UniversalValue Medic = new UniversalValue(11, Resource.Medic);
        /// <summary>
        /// `ArmInFullMode` and `ArmImmediately` carry the same code, 12, and differ only in label
        /// and instance.
        /// </summary>
        public static UniversalValue ArmInFullMode = new UniversalValue(12, Resource.ArmInFullMode);
        public static UniversalValue ArmImmediately = new UniversalValue(12, Resource.ArmImmediately);
        public static UniversalValue ArmInSleepMode = new UniversalValue(47, Resource.ArmInSleepMode);
        public static UniversalValue ArmInStayMode = new UniversalValue(48, Resource.ArmInStayMode);
    }
}
