using System.ComponentModel;
using System.Resources;
using GaltaLio.Resources;

namespace GaltaLio.Models
{
	public enum TimeElement
	{
		[Description("Unknown")]
		UNKNOWN = -0xFF,

		[Description("Inactive")]
		INACTIVE = -0xFE,

		[Description("Always")]
		ALWAYS = -0xFD,

		[Description("ALWAYS_Alarm")]
		ALWAYS_Alarm = -0xFC,

		[Description("ALWAYS_ArmedStatus")]
		ALWAYS_ArmedStatus = -0xFB,

		[Description("ALWAYS_PowerSupplyFault")]
		ALWAYS_PowerSupplyFault = -0xFA,

		[Description("ALWAYS_CommunicationLoss")]
		ALWAYS_CommunicationLoss = -0xF9,

		[Description("ALWAYS_GsmJammingIndicator")]
		ALWAYS_GsmJammingIndicator = -0xF8,

		[Description("ALWAYS_AlarmAndChirp")]
		ALWAYS_AlarmAndChirp = -0xF7,

		[Description("NoDisable")]
		NODISABLE = -0xF6,


		[Description("CustomValue")]
		CUSTOM = 0,

		[Description("AlarmMemory")]
		MEMORY = 1000000,

		[Description("10 ms")]
		MS_10 = 1000001,

		[Description("50 ms")]
		MS_50 = 1000002,

		[Description("100 ms")]
		MS_100 = 1000003,

		[Description("200 ms")]
		MS_200 = 1000004,

		[Description("250 ms")]
		MS_250 = 1000005,

		[Description("300 ms")]
		MS_300 = 1000006,

		[Description("350 ms")]
		MS_350 = 1000007,

		[Description("400 ms")]
		MS_400 = 1000008,

		[Description("500 ms")]
		MS_500 = 1000009,

		[Description("750 ms")]
		MS_750 = 1000010,

		[Description("SEC_1")]
		SEC_1 = 1000011,

		[Description("SEC_1_MS_500")]
		SEC_1_MS_500 = 1000012,

		[Description("SEC_2")]
		SEC_2 = 1000013,

		[Description("SEC_3")]
		SEC_3 = 1000014,

		[Description("SEC_5")]
		SEC_5 = 1000015,

		[Description("SEC_7")]
		SEC_7 = 1000016,

		[Description("SEC_10")]
		SEC_10 = 1000017,

		[Description("SEC_15")]
		SEC_15 = 1000018,

		[Description("SEC_20")]
		SEC_20 = 1000019,

		[Description("SEC_30")]
		SEC_30 = 1000020,

		[Description("SEC_45")]
		SEC_45 = 1000021,

		[Description("MIN_1")]
		MIN_1 = 1000022,

		[Description("MIN_1_SEC_10")]
		MIN_1_SEC_10 = 1000023,

		[Description("MIN_1_SEC_30")]
		MIN_1_SEC_30 = 1000024,

		[Description("MIN_2")]
		MIN_2 = 1000025,

		[Description("MIN_2_SEC_30")]
		MIN_2_SEC_30 = 1000026,

		[Description("MIN_3")]
		MIN_3 = 1000027,

		[Description("MIN_4")]
		MIN_4 = 1000028,

		[Description("MIN_5")]
		MIN_5 = 1000029,

		[Description("MIN_10")]
		MIN_10 = 1000030,

		[Description("MIN_15")]
		MIN_15 = 1000031,

		[Description("MIN_20")]
		MIN_20 = 1000032,

		[Description("MIN_30")]
		MIN_30 = 1000033,

		[Description("MIN_45")]
		MIN_45 = 1000034,

		[Description("HOUR_1")]
		HOUR_1 = 1000035,

		[Description("HOUR_1_MIN_30")]
		HOUR_1_MIN_30 = 1000036,

		[Description("HOUR_2")]
		HOUR_2 = 1000037,

		[Description("HOUR_3")]
		HOUR_3 = 1000038,

		[Description("HOUR_4")]
		HOUR_4 = 1000039,

		[Description("HOUR_5")]
		HOUR_5 = 1000040,

		[Description("HOUR_6")]
		HOUR_6 = 1000041,

		[Description("HOUR_7")]
		HOUR_7 = 1000042,

		[Description("HOUR_8")]
		HOUR_8 = 1000043,

		[Description("HOUR_10")]
		HOUR_10 = 1000044,

		[Description("HOUR_12")]
		HOUR_12 = 1000045,

		[Description("HOUR_15")]
		HOUR_15 = 1000046,

		[Description("HOUR_16")]
		HOUR_16 = 1000047,

		[Description("HOUR_18")]
		HOUR_18 = 1000048,

		[Description("HOUR_23")]
		HOUR_23 = 1000049,

		[Description("HOUR_24")]
		HOUR_24 = 1000050,

		[Description("DAY_1")]
		DAY_1 = 1000051,

		[Description("DAY_2")]
		DAY_2 = 1000052,

		[Description("DAY_3")]
		DAY_3 = 1000053,

		[Description("DAY_4")]
		DAY_4 = 1000054,

		[Description("DAY_5")]
		DAY_5 = 1000055,

		[Description("DAY_6")]
		DAY_6 = 1000056,

		[Description("DAY_7")]
		DAY_7 = 1000057
	}
}
