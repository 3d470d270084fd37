using GaltaLio.Utils.Attributes;
using System.ComponentModel;

namespace GaltaLio.Domain.Inputs
{
    /// <summary>
    /// Locked is -1, so Instant is 0 and the rest count up from there. Inserting a member shifts
    /// every later value.
    /// </summary>
    public enum InputResponseType
    {
        [Description("Locked")]
        Locked = -1,
        [Description("Instant")]
        Instant,
        /// <summary>
        /// The Delayed attribute marks the delayed types: Delayed, InteriorDelayed and
        /// NightWithPrealarm.
        /// </summary>
        [Description("Delayed")]
        [Delayed]
        Delayed,
        [Description("Burglary24h")]
        Burglary24h,
        /// <summary>
        /// Description does not match the member name.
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
    }
}
