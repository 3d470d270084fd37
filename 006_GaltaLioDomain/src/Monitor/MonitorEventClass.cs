/*
 * Numbers monitor event classes. Unknown is -1, and Event starts an implicit count at 0 that ends
 * with WirelessInputEvent = 32. ReportEth restarts the count at 34, leading on to LowVoltage = 52,
 * so 33 is the only value left without a member.
 */
using System;
using System.ComponentModel;

namespace GaltaLio.Domain.Monitor
{
    public enum MonitorEventClass
    {
        /// <summary>
        /// Keeping Unknown at -1 makes Event, not Unknown, the default(MonitorEventClass) value of
        /// 0.
        /// </summary>
        Unknown = -1,

        [Description("MonitorEvent_Category_Event")]
        Event,

        /// <summary>
        /// DebugString, like every Ex member, carries no Description.
        /// </summary>
        DebugString,

        String,

        Status,

        ReportVoice,

        [Description("MonitorEvent_Category_ReportGprs")]
        ReportGprs,

        [Description("MonitorEvent_Category_ReportSms")]
        ReportSms,

        [Description("MonitorEvent_Category_Communication")]
        Communication,

        [Description("MonitorEvent_Category_Sms")]
        Sms,

        [Description("MonitorEvent_Category_Gprs")]
        Gprs,

        [Description("MonitorEvent_Category_CmdArgs")]
        CmdArgs,

        [Description("MonitorEvent_Category_ModemResponse")]
        ModemResponse,

        MultiString,

        [Description("MonitorEvent_Category_State")]
        State,

        Desc,

        DebugMultistring,

        /// <summary>
        /// Each Ex member equals its counterpart from Event to DebugMultistring plus 16, e.g.
        /// Status 3 and StatusEx 19. This holds for all sixteen pairs, including Event 0 and
        /// EventInfoEx 16.
        /// </summary>
        EventInfoEx,

        DebugStringEx,

        StringEx,

        StatusEx,

        EventReportVoiceEx,

        ReportGprsEx,

        ReportSmsEx,

        CommunicationEx,

        SmsEx,

        GprsEx,

        CmdArgsEx,

        ModemResponseEx,

        MultiStringEx,

        StateEx,

        DescEx,

        DebugMultistringEx,

        [Description("MonitorEvent_Category_EventFromWirelessDevice")]
        WirelessInputEvent,

        /// <summary>
        /// One member inserted above would take 33 without a clash. A second would reach 34 and
        /// share ReportEth's value.
        /// </summary>
        [Description("MonitorEvent_Category_ReportEth")]
        ReportEth = 34,

        [Description("MonitorEvent_Category_Eth")]
        Eth,

        MultiStatus,

        [Description("MonitorEvent_Category_ReportWifi")]
        ReportWifi,

        [Description("MonitorEvent_Category_Wifi")]
        WiFi,

        // Members that no name above stands for.
        Feedback = 39,
        EnrollAck = 40,
        Unenroll = 41,
        InputStatus = 42,
        ZoneBypass = 43,
        InputBypass = 44,
        OutputStatus = 45,
        SequenceActivity = 46,
        ElectricalShock = 47,
        PartitionArmedState = 48,
        PartitionTriggered = 49,
        PartitionPreAlarm = 50,
        DeviceState = 51,
        LowVoltage = 52
    }
}
