/*
 * Models one monitor log entry and its per-day grouping, and converts entries to and from a single
 * CSV line. ToStringCSV writes the date, time, class description, quoted text, class number, type
 * and number. FromStringCSV reads back the date, time, text and class. It then takes the display
 * settings from an empty event of that class made by GetMonitorEventFromClass. Type and number are
 * written but not read back.
 */
using System;
using System.Globalization;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Domain.Monitor.MonitorEvents.Utils;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Monitor
{
    /// <summary>
    /// Groups log events by calendar day; two groups are equal when both the date and the id match.
    /// </summary>
    public class LogEventGroup : IListGroupItem
    {
        public DateTime Date { get; set; }

        public long GroupId { get; set; }
        /// <summary>
        /// Formatted with the current culture's short date pattern.
        /// </summary>
        public string GroupTitle => Date.ToShortDateString();

        public LogEventGroup(DateTime date, int id)
        {
            Date = date;
            GroupId = id;
        }
        
        public override bool Equals(object obj)
        {
            var eventGroup = obj as LogEventGroup;
            if (eventGroup != null)
                return eventGroup.Date == Date && eventGroup.GroupId == GroupId;
            // Any object that is not a LogEventGroup falls back to object's reference equality.
            return base.Equals(obj);
        }

        public override string ToString()
        {
            return Date.ToShortDateString();
        }

        public override int GetHashCode()
        {
            unchecked
            {
                // Combines the same two fields that Equals compares. The unchecked block lets the
                // multiplication wrap instead of throwing in a checked build.
                return (Date.GetHashCode() * 397) ^ GroupId.GetHashCode();
            }
        }
    }
    
    public class LogEvent
    {
        /// <summary>
        /// The ff part is hundredths of a second, as in 14:05:09.25.
        /// </summary>
        public static readonly string TimeFormat = "HH:mm:ss.ff";
        public static readonly string DateFormat = "dd.MM.yyyy";

        public int Id { get; set; }
        public MonitorEventClass EventClass { get; set; }
        public string Text { get; set; }
        public DateTime DateTime { get; set; }
        public string Time => DateTime.ToString(TimeFormat);
        public string Date => DateTime.ToString(DateFormat);
        public string DateTimeFormatted => Date + "\n" + Time;
        public bool ShowOnLog { get; set; }
        public bool SaveToFile { get; set; }
        public DateTime GroupDate { get; set; }
        public LogEventGroup Group { get; set; }
        public bool IsGroupStarter { get; set; }
        public string ImageResourceName { get; set; }
        public string ImageColor { get; set; }
        public MonitorEventBase OriginalEvent { get; private set; }
        
        public LogEvent(DateTime dateTime, MonitorEventBase baseEvent)
        {
            // Each event starts in a group with id -1 for its day. GroupDate drops the time part,
            // so all events of one day share the same GroupDate.
            GroupDate = dateTime.Date;
            Group = new LogEventGroup(GroupDate, -1);
            DateTime = dateTime;
            OriginalEvent = baseEvent;
        }

        public string ToStringCSV()
        {
            var eventNumber = OriginalEvent as IMonitorEventNumber;
            var eventType = OriginalEvent as IMonitorEventType;
            var commType = OriginalEvent as ICommunicationEventType;

            // Line breaks become the \nl\ marker so each record stays on one line. CRLF is
            // replaced first; otherwise only its LF would be swapped and a stray CR would remain.
            var text = Text.Replace("\r\n", "\\nl\\").Replace("\n", "\\nl\\");

            string[] csvArr = {
                DateTime.ToShortDateString(),
                Time,
                EventClass.EnumDescriptionToString(),
                text.EncloseInQuotations(),
                ((int) EventClass).ToString(),
                eventType != null 
                    ? ((int) eventType.Type).ToString() 
                    : commType != null ? ((int) commType.Type).ToString() : string.Empty,
                eventNumber?.Number.ToString() ?? string.Empty
            };

            return string.Join(",", csvArr);
        }

        public static LogEvent FromStringCSV(string text, int id = 0)
        {
            var firstQuoteIndex = text.IndexOf('"');
            var lastQuoteIndex = text.LastIndexOf('"');
            
            if (firstQuoteIndex == -1 || lastQuoteIndex == -1)
                return null;

            // Removing everything from the first quote to the last keeps commas inside the message
            // from splitting it. The gap leaves an empty token where the text was, so the class
            // number lands at index 4.
            string[] tokens = (text.Substring(0, firstQuoteIndex) + text.Substring(lastQuoteIndex + 1)).Split(',');

            // The date is parsed with the current culture, matching the ToShortDateString used
            // when writing. The time uses the fixed format.
            var date = DateTime.Parse(tokens[0]);
            var time = DateTime.ParseExact(tokens[1], TimeFormat, CultureInfo.InvariantCulture);
            // Hundredths come through as milliseconds, so .25 becomes 250 ms.
            var dateTime = new DateTime(date.Year, date.Month, date.Day, time.Hour, time.Minute, time.Second, time.Millisecond);
            
            var messageInQuotes = text.Substring(firstQuoteIndex + 1, lastQuoteIndex - firstQuoteIndex - 1);
            // Doubled quotes inside the message collapse to one, and markers turn back into CRLF.
            // A break that was LF-only when written therefore returns as CRLF.
            messageInQuotes = messageInQuotes.Replace(string.Format("{0}{0}", '\"'), string.Format("{0}", '\"'));
            messageInQuotes = messageInQuotes.Replace("\\nl\\", "\r\n");

            var eventClass = (MonitorEventClass)int.Parse(tokens[4]);
            
            // This instance serves only as a template for ShowOnLog, SaveToFile and the image. It
            // carries an empty frame, not the original event data.
            var monitorBaseEvent = GetMonitorEventFromClass(eventClass);

            return new LogEvent(dateTime, monitorBaseEvent)
            {
                Id = id, Text = messageInQuotes, ShowOnLog = monitorBaseEvent.ShowOnLog,
                SaveToFile = monitorBaseEvent.SaveToFile, 
                EventClass = eventClass,
                ImageResourceName = monitorBaseEvent.ImageResourceName,
                ImageColor = monitorBaseEvent.ImageColor
            };
        }

        public override string ToString()
        {
            return $"{DateTime}\t{EventClass.EnumDescriptionToString()}\t{Text}";
        }

        /// <summary>
        /// Maps each known class to its event type around an empty frame. Any other value, such as
        /// an unrecognised number read from CSV, gives UnknownMonitorEvent.
        /// </summary>
        public static MonitorEventBase GetMonitorEventFromClass(MonitorEventClass eventClass)
        {
            switch (eventClass)
            {
                case MonitorEventClass.Event:
                    return new EventMonitorEvent(new EventFrame());
                case MonitorEventClass.DebugString:
                    return new DebugStringMonitorEvent(new EventFrame());
                case MonitorEventClass.String:
                    return new StringMonitorEvent(new EventFrame());
                case MonitorEventClass.ReportGprs:
                    return new ReportGPRSMonitorEvent(new EventFrame());
                case MonitorEventClass.ReportSms:
                    return new ReportSMSMonitorEvent(new EventFrame());
                case MonitorEventClass.Communication:
                    return new CommunicationMonitorEvent(new EventFrame());
                case MonitorEventClass.Sms:
                    return new SmsMonitorEvent(new EventFrame());
                case MonitorEventClass.Gprs:
                    return new GprsMonitorEvent(new EventFrame());
                case MonitorEventClass.CmdArgs:
                    return new CmdArgsMonitorEvent(new EventFrame());
                case MonitorEventClass.ModemResponse:
                    return new ModemResponseMonitorEvent(new EventFrame());
                case MonitorEventClass.State:
                    return new StateMonitorEvent(new EventFrame());
                case MonitorEventClass.Desc:
                    return new DescMonitorEvent(new EventFrame());
                case MonitorEventClass.WirelessInputEvent:
                    return new EventWirelessInputEvent(new EventFrame());
                case MonitorEventClass.ReportEth:
                    return new ReportETHMonitorEvent(new EventFrame());
                case MonitorEventClass.Eth:
                    return new ETHMonitorEvent(new EventFrame());
                case MonitorEventClass.ReportWifi:
                    return new ReportWIFIMonitorEvent(new EventFrame());
                case MonitorEventClass.WiFi:
                    return new WifiMonitorEvent(new EventFrame());    
                default:
                    return new UnknownMonitorEvent(new EventFrame());
            }
        }
    }
}
