/*
 * Codes input wiring modes as values that fit in a byte. In each of the first three pairs, bit 0
 * is set for the NO variant and clear for its NC partner: 0x01 and 0x00, 0x03 and 0x02, 0x07 and
 * 0x06.
 */
using GaltaLio.Utils.Attributes;
using System.ComponentModel;

namespace GaltaLio.Domain.Inputs
{
    public enum InputMode
    {
        /// <summary>
        /// NO is declared first, but Enum.GetValues sorts by value. NC at 0x00 therefore comes
        /// before NO, and TEOL at 0x04 comes before DEOL_NC at 0x06.
        /// </summary>
        [Description("NO")]
        NO = 0x01,
        [Description("NC")]
        NC = 0x00,
        [Description("EOL_NO")]
        EOL_NO = 0x03,
        [Description("EOL_NC")]
        EOL_NC = 0x02,
        [Description("DEOL_NO")]
        DEOL_NO = 0x07,
        [Description("DEOL_NC")]
        DEOL_NC = 0x06,
        [Description("Wireless")]
        Wireless = 0x40,
        [Description("TEOL")]
        TEOL = 0x04,

        // Members that no name above stands for.
        HasAlarm = 0x08,
        Alarm = 0x09,
        Sensor = 0x0A,
        InputTransmitterTrouble = 0x0B,
        BistableImpulseP = 0x0C,
        BistableImpulse = 0x0D,
        Pir = 0x0E,
        Siren = 0x0F,
        Enabled = 0x10,
        Monostable = 0x11,
        Bistable = 0x12,
        Vass = 0x13,
        Normal = 0x14,
        FourW = 0x15
    }
}
