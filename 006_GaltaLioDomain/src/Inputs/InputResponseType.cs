/*
 * Names the ways an input responds. Locked is -1, so the implicit numbering runs from Instant = 0
 * to ArmingDisarmingByStateChange = 14, and the explicit block starts at 16. Delayed,
 * InteriorDelayed and NightWithPrealarm carry a Delayed attribute; no other member does.
 */
using GaltaLio.Utils.Attributes;
using System.ComponentModel;

namespace GaltaLio.Domain.Inputs
{
    public enum InputResponseType
    {
        [Description("Locked")]
        Locked = -1,
        /// <summary>
        /// Instant = 0 is also default(InputResponseType), so an unset field reads as Instant, not
        /// Locked.
        /// </summary>
        [Description("Instant")]
        Instant,
        [Description("Delayed")]
        [Delayed]
        Delayed,
        [Description("Burglary24h")]
        Burglary24h,
        /// <summary>
        /// The Description text ArmingDisarmingByViolation differs from the member name.
        /// </summary>
        [Description("ArmingDisarmingByViolation")]
        ArmingDisarming,
        [Description("Tamper24h")]
        Tamper24h,
        [Description("InteriorDelayed")]
        [Delayed]
        InteriorDelayed,        
        [Description("BurglarySilent24h")]
        BurglarySilent24h,
        [Description("Fire24h")]
        Fire24h,
        [Description("Perimeter")]
        Perimeter,
        [Description("PerimeterExit")]
        PerimeterExit,
        [Description("Gas24h")]
        Gas24h,
        [Description("WaterLeakage24h")]
        WaterLeakage24h,
        [Description("Night")]
        Night,
        [Description("NightWithPrealarm")]
        [Delayed]
        NightWithPrealarm,
        [Description("ArmingDisarmingByStateChange")]
        ArmingDisarmingByStateChange,

        // Members that no name above stands for.
        InputResponseExitDelay = 16,
        InputResponseEntryDelay1 = 17,
        InputResponseEntryDelay2 = 18,
        InputResponseEntryDelay1_SilentExit = 19,
        InputResponseEntryDelay2_SilentExit = 20,
        InputResponseInstantOn = 21,
        InputResponseCold24Hour = 22,
        InputResponseWaterValve = 23,
        InputResponseTotalDuress = 24,
        /// <summary>
        /// No member has the value 15 or 25: the numbers jump from 14 to 16 and from 24 to 26.
        /// </summary>
        Alarm = 26,
        Alarm1 = 27,
        Ignore = 28,
        Ignore1 = 29,
        Exit = 30,
        Full = 31,
        Entry = 32,
        NormallyOpen24H = 33,
        NormallyClose24H = 34,
        NormallyOpenSeal24H = 35,
        NormallyCloseSeal24H = 36,
        NormallyOpen24HDoesNotCountInStatistics = 37,
        NormallyClose24HDoesNotCountInStatistics = 38,
        KEYSWITCH_ALARM_SILENCE = 39
    }
}
