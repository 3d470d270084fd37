/*
 * Names device kinds that Newtonsoft.Json writes as the lower-case EnumMember strings, such as
 * "lx" for LX.
 */
using GaltaLio.Utils.Attributes;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace GaltaLio.Domain.Connection
{ 
    [JsonConverter(typeof(StringEnumConverter))]
    public enum OsmDeviceType
    {
        [Description("None")]
        [OsmDeviceType("none")]
        [EnumMember(Value="none")]
        None,

        [Description("LX")]
        [OsmDeviceType("lx")]
        [EnumMember(Value = "lx")]
        LX,

        [Description("AG")]
        [OsmDeviceType("ag")]
        [EnumMember(Value = "ag")]
        AG,

        [Description("AT")]
        [OsmDeviceType("at")]
        [EnumMember(Value = "at")]
        AT,

        /// <summary>
        /// CP takes the implicit value 4, so the explicit 5 below follows it without a gap.
        /// </summary>
        [Description("CP")]
        [OsmDeviceType("cp")]
        [EnumMember(Value = "cp")]
        CP,

        // Members that no name above stands for.
        MiniOsm = 5,
        /// <summary>
        /// MiniOsm, MasterOsm and DtOCS08 have no EnumMember, so StringEnumConverter writes their
        /// member names as they stand.
        /// </summary>
        MasterOsm = 6,
        DtOCS08 = 7
    }
}
