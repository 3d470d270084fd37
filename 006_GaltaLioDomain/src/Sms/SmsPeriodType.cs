/*
 * SMS period choices with explicit codes and descriptions. A code is not the period length and
 * codes are not evenly spaced: FiveMinutes is 0, OneHour 11 and OneDay 167. Converting between a
 * code and a duration therefore has to go member by member, not by arithmetic.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Sms
{
    public enum SmsPeriodType
    {
        [Description("MIN_5")]
        FiveMinutes = 0,
        [Description("MIN_10")]
        TenMinutes = 1,
        [Description("MIN_15")]
        FifteenMinutes = 2,
        [Description("MIN_30")]
        ThirtyMinutes = 5,
        [Description("HOUR_1")]
        OneHour = 11,
        [Description("HOUR_2")]
        TwoHours = 23,
        [Description("HOUR_6")]
        SixHours = 71,
        [Description("HOUR_12")]
        TwelveHours = 143,
        [Description("DAY_1")]
        OneDay = 167,
        [Description("DAY_7")]
        SevenDays = 173,
        /// <summary>
        /// Maximum is 255, the largest value a byte can hold.
        /// </summary>
        [Description("Maximum")]
        Maximum = 255
    }
}
