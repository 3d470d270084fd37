/*
 * ContactID is 0 and SIA is 3; no member has the value 1 or 2.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Device
{
    public enum ProtocolType
    {
        [Description("ContactID")]
        ContactID = 0,
        [Description("SIA")]
        SIA = 3
    }
}
