/*
 * Numbers zone modes with values running from 0 to 19 without gaps. The first four match
 * InputMode: NC 0, NO 1, EOL_NC 2, EOL_NO 3. From DEOL_NC on the two enums differ, 4 here against
 * 0x06 there, so a plain cast between them mislabels those modes.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Monitor.MonitorEvents.Packages
{
    public enum ZoneStatusZoneMode
    {
        [Description("NC")]
        NC = 0,

        [Description("NO")]
        NO= 1,
        
        [Description("EOL_NC")]
        EOL_NC = 2,
        
        [Description("EOL_NO")]
        EOL_NO = 3,

        [Description("DEOL_NC")]
        DEOL_NC = 4,

        [Description("DEOL_NO")]
        DEOL_NO = 5,

        [Description("TEOL")]
        TEOL_A = 6,
       
        /// <summary>
        /// Shares the text TEOL with TEOL_A, so going from a Description back to a member cannot
        /// tell the two apart.
        /// </summary>
        [Description("TEOL")]
        TEOL_B = 7,
                
        [Description("Wireless")]
        Wireless = 8,
       
        [Description("Unused2")]
        Unused = 9,

        // Members that no name above stands for.
        Disarmed = 10,
        InstantArmFullPrt = 11,
        InstantArm = 12,
        StayArm = 13,
        Fire = 14,
        AlwaysOn24H = 15,
        Silent24H = 16,
        Audible24H = 17,
        NoMode = 18,
        Unknown = 19
    }
}
