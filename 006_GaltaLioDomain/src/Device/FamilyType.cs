/*
 * Names device families, written to JSON as strings. None has no EnumMember, so it is written as
 * None.
 */
using Newtonsoft.Json.Converters;
using Newtonsoft.Json;
using System.Runtime.Serialization;

namespace GaltaLio.Domain.Device
{
    [JsonConverter(typeof(StringEnumConverter))]
    public enum FamilyType
    {
        None = 0,
        [EnumMember(Value = "LX")]
        LX = 1,
        [EnumMember(Value = "AG")]
        AG = 2,
        [EnumMember(Value = "PX")]
        PX = 3,
        [EnumMember(Value = "GD")]
        GD = 4,
        /// <summary>
        /// CP is 6; no member has the value 5.
        /// </summary>
        [EnumMember(Value = "CP")]
        CP = 6
    }
}
