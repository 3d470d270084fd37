/*
 * Lists named time choices, each with a Description text that code reading the attribute gets in
 * place of the member name. The values fall into three bands. Negative members from -255 to -234
 * name choices that are not lengths of time, CUSTOM is 0, and members from 1000000 up name alarm
 * memory and fixed durations. Numbers follow the order members were declared, not their length, so
 * comparing two duration members numerically does not compare their durations.
 */
using System.ComponentModel;
using System.Resources;
using GaltaLio.Resources;

namespace GaltaLio.Models
{
	public enum TimeElement
	{
		/// <summary>
		/// The negatives are written in hex: -0xFF is -255, and each following member rises by one
		/// up to NODISABLE at -0xF6, which is -246.
		/// </summary>
		[Description("Unknown")]
		UNKNOWN = -0xFF,

		[Description("Inactive")]
		INACTIVE = -0xFE,

		/// <summary>
		/// ALWAYS and each ALWAYS_ variant are distinct values, so a test for ALWAYS does not match
		/// the variants.
		/// </summary>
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


		/// <summary>
		/// Zero sits between the negative band and the duration band, so no other member shares it.
		/// </summary>
		[Description("CustomValue")]
		CUSTOM = 0,

		/// <summary>
		/// Start of the positive band; durations follow from 1000001 on.
		/// </summary>
		[Description("AlarmMemory")]
		MEMORY = 1000000,

		/// <summary>
		/// In this first run the millisecond Descriptions are readable text such as "10 ms", while
		/// from SEC_1 on they repeat the member name.
		/// </summary>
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

		/// <summary>
		/// 1000057 ends the first run of durations; later durations continue from 1000058.
		/// </summary>
		[Description("DAY_7")]
		DAY_7 = 1000057,

		// Durations and output modes the configuration pages offer beyond those above.
		[Description("ALWAYS_NO")]
		ALWAYS_NO = -245,

		/// <summary>
		/// With ALWAYS_NO at -245, one above NODISABLE, the negative band keeps rising by one to
		/// STROBEOUT at -234.
		/// </summary>
		[Description("ALWAYS_MENU")]
		ALWAYS_MENU = -244,

		[Description("ALWAYS_HOME")]
		ALWAYS_HOME = -243,

		[Description("ALWAYS_DURESS")]
		ALWAYS_DURESS = -242,

		[Description("ALWAYS_ALARM_SILENCE")]
		ALWAYS_ALARM_SILENCE = -241,

		[Description("ALWAYS_EMERGENCY")]
		ALWAYS_EMERGENCY = -240,

		[Description("BELLOUT")]
		BELLOUT = -239,

		[Description("SIRENOUT")]
		SIRENOUT = -238,

		[Description("FLASHING")]
		FLASHING = -237,

		[Description("DISARM")]
		DISARM = -236,

		[Description("FIREOUT")]
		FIREOUT = -235,

		[Description("STROBEOUT")]
		STROBEOUT = -234,

		/// <summary>
		/// MS_15 takes 1000058 although 15 ms is shorter than MS_50 at 1000002, so the durations
		/// from here on are not in length order.
		/// </summary>
		[Description("MS_15")]
		MS_15 = 1000058,

		[Description("SEC_4")]
		SEC_4 = 1000059,

		[Description("SEC_8")]
		SEC_8 = 1000060,

		[Description("SEC_16")]
		SEC_16 = 1000061,

		[Description("SEC_32")]
		SEC_32 = 1000062,

		[Description("MIN_25")]
		MIN_25 = 1000063,

		/// <summary>
		/// SEC_25 at 1000064 follows MIN_25 at 1000063, which is again out of length order.
		/// </summary>
		[Description("SEC_25")]
		SEC_25 = 1000064,

		[Description("SEC_35")]
		SEC_35 = 1000065,

		[Description("SEC_40")]
		SEC_40 = 1000066,

		[Description("MIN_4_SEC_30")]
		MIN_4_SEC_30 = 1000067,

		[Description("MIN_7")]
		MIN_7 = 1000068,

		[Description("MIN_8")]
		MIN_8 = 1000069,

		[Description("MIN_11")]
		MIN_11 = 1000070,

		[Description("MIN_13_SEC_20")]
		MIN_13_SEC_20 = 1000071,

		[Description("HOUR_3_MIN_30")]
		HOUR_3_MIN_30 = 1000072,

		[Description("HOUR_11")]
		HOUR_11 = 1000073,

		[Description("HOUR_9")]
		HOUR_9 = 1000074,

		[Description("HOUR_14")]
		HOUR_14 = 1000075,

		[Description("HOUR_19")]
		HOUR_19 = 1000076,

		[Description("HOUR_20")]
		HOUR_20 = 1000077,

		/// <summary>
		/// Second-and-millisecond values such as SEC_1_MS_100 are numbered after the whole-second
		/// ones, not between SEC_1 and SEC_2.
		/// </summary>
		[Description("SEC_1_MS_100")]
		SEC_1_MS_100 = 1000078,

		[Description("SEC_1_MS_700")]
		SEC_1_MS_700 = 1000079,

		[Description("SEC_1_MS_800")]
		SEC_1_MS_800 = 1000080,

		[Description("SEC_2_MS_100")]
		SEC_2_MS_100 = 1000081,

		[Description("SEC_2_MS_200")]
		SEC_2_MS_200 = 1000082,

		[Description("SEC_2_MS_500")]
		SEC_2_MS_500 = 1000083,

		[Description("SEC_2_MS_600")]
		SEC_2_MS_600 = 1000084,

		[Description("SEC_2_MS_800")]
		SEC_2_MS_800 = 1000085,

		[Description("SEC_2_MS_900")]
		SEC_2_MS_900 = 1000086,

		[Description("SEC_3_MS_100")]
		SEC_3_MS_100 = 1000087,

		[Description("SEC_3_MS_300")]
		SEC_3_MS_300 = 1000088,

		[Description("SEC_3_MS_400")]
		SEC_3_MS_400 = 1000089,

		[Description("SEC_3_MS_500")]
		SEC_3_MS_500 = 1000090,

		/// <summary>
		/// MS_150 at 1000091 is far from MS_100 at 1000003 and MS_200 at 1000004, so millisecond
		/// members cannot be found as one numeric run.
		/// </summary>
		[Description("MS_150")]
		MS_150 = 1000091,

		[Description("MS_600")]
		MS_600 = 1000092,

		[Description("MS_700")]
		MS_700 = 1000093,

		[Description("MS_800")]
		MS_800 = 1000094,

		[Description("MS_900")]
		MS_900 = 1000095,

		[Description("SEC_1_MS_200")]
		SEC_1_MS_200 = 1000096,

		[Description("SEC_1_MS_900")]
		SEC_1_MS_900 = 1000097,

		/// <summary>
		/// The highest value is 1000098; a new member given a number already in use would compare
		/// equal to the member that holds it.
		/// </summary>
		[Description("HOUR_17")]
		HOUR_17 = 1000098,
	}
}
