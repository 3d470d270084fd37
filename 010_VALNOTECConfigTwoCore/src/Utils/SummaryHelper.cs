/*
 * Holds process-wide static lock flags for several configuration areas. Each flag starts false
 * until it is set.
 */
namespace VALNOTEC.Config.Two.Core.Utils
{
    public static class SummaryHelper
    {
        public static bool IsPremisesLocked { get; set; }
        public static bool IsDefaultsRestoralLocked { get; set; }
        public static bool IsCommunicationParametersLocked { get; set; }

        public static bool IsEmbeddedWWWServerLocked { get; set; }

        public static bool FirmwareVersionChangeLocked { get; set; }

        public static bool DeviceStateDisplaymentLocked { get; set; }
    }
}
