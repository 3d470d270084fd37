/*
 * Numbers device models, which Newtonsoft.Json writes as strings through StringEnumConverter: the
 * EnumMember value where one is set, and the member name otherwise. Values run without gaps from
 * None = 0 to LX2M = 39, then jump to CPX = 100 and HAC = 101. Only a few members carry a
 * Description, and its text can differ from the JSON string.
 */
using GaltaLio.Domain.Connection;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using System.ComponentModel;
using System.Runtime.Serialization;

namespace GaltaLio.Domain.Device
{
    /// <summary>
    /// The converter is set on the enum itself, so DeviceType values serialize as strings wherever
    /// they appear, unless a property names another converter.
    /// </summary>
    [JsonConverter(typeof(StringEnumConverter))]
    public enum DeviceType
    {
        /// <summary>
        /// None is written to JSON as "Unknown", not "None".
        /// </summary>
        [Description("None")]
        [EnumMember(Value = "Unknown")]
        None = 0,

        [EnumMember(Value="LX10")]
        LX10 = 1,

        [EnumMember(Value = "LX20")]
        LX20 = 2,

        [EnumMember(Value = "PX100N")]
        PX100N = 3,

        [EnumMember(Value = "PX100D")]
        PX100D = 4,

        [EnumMember(Value = "ActiveGuard")]
        ActiveGuard = 5,

        [EnumMember(Value = "EX20")]
        EX20 = 6,

        [EnumMember(Value = "PX200N")]
        PX200N = 7,

        [EnumMember(Value = "LX20G")]
        LX20G = 8,

        [EnumMember(Value = "LX20GL")]
        LX20GL = 9,

        [EnumMember(Value = "EX10")]
        EX10 = 10,

        [EnumMember(Value = "GD30")]
        GD30 = 11,

        [EnumMember(Value = "LX20S")]
        LX20S = 12,

        [EnumMember(Value = "GD30v2")]
        GD30v2 = 13,

        [EnumMember(Value = "LX2N")]
        LX2N = 14,

        [EnumMember(Value = "ActiveTrack")]
        ActiveTrack = 15,
        
        [EnumMember(Value = "CPX200N")]
        CPX200N = 16,

        [EnumMember(Value = "CPX200NW")]
        CPX200NW = 17,

        [EnumMember(Value = "FPX")]
        FPX = 18,

        [EnumMember(Value = "RPX")]
        RPX = 19,

        [EnumMember(Value = "LX2NB")]
        LX2NB = 20,

        [EnumMember(Value = "LX1NB")]
        LX1NB = 21,

        [EnumMember(Value = "CPX200NWB")]
        CPX200NWB = 22,
    
        /// <summary>
        /// The Description text CallistoW does not reach JSON, which still writes CPX200NB.
        /// </summary>
        [Description("CallistoW")]
        [EnumMember(Value = "CPX200NB")]
        CPX200NB = 23,

        [EnumMember(Value = "PX200NB")]
        PX200NB = 24,

        [EnumMember(Value = "EPX400")]
        EPX400 = 25,

        [EnumMember(Value = "LX20B")]
        LX20B = 26,

        [EnumMember(Value = "ActiveTrack2")]
        ActiveTrack2 = 27,

        [EnumMember(Value = "CPX220NWB")]
        CPX220NWB = 28,

        /// <summary>
        /// Likewise, Callisto32 is Description text only; JSON writes CPX230NWB.
        /// </summary>
        [Description("Callisto32")]
        [EnumMember(Value = "CPX230NWB")]
        CPX230NWB = 29,

        [EnumMember(Value = "WX2NB")]
        WX2NB = 30,

        [EnumMember(Value = "CPX300W")]
        CPX300W = 31,

        [EnumMember(Value = "ActiveTrackBP")]
        ActiveTrackBP = 32,

        [EnumMember(Value = "TPTv2")]
        TPTv2 = 33,

        /// <summary>
        /// The Description keeps a hyphen that the JSON string EPX400XC drops.
        /// </summary>
        [Description("EPX400-xC")]
        [EnumMember(Value = "EPX400XC")]
        EPX400XC = 34,

        /// <summary>
        /// With no EnumMember, JSON carries the member name EPX400A20CU, not the hyphenated
        /// Description.
        /// </summary>
        [Description("EPX400-A20CU")]
        EPX400A20CU = 35,

        [EnumMember(Value = "LX30B")]
        LX30B = 36,

        [EnumMember(Value = "LX3NB")]
        LX3NB = 37,

        [Description("LX400-xC")]
        [EnumMember(Value = "LX400XC")]
        LX400XC = 38,

        [EnumMember(Value = "LX2M")]
        LX2M = 39,

        // Members that no name above stands for.
        CPX = 100,
        /// <summary>
        /// CPX and HAC also have no EnumMember, so JSON carries their member names.
        /// </summary>
        HAC = 101
    }
}
