/*
 * Maps every TimeElement to a TimeValue, made of a TimeType unit and an amount, and offers fixed
 * lists of elements for particular settings. It also converts a value back into an element.
 * GetTimeElement finds an exact entry, either through TimeValue's == operator or by ValueInMS
 * within 0.01, and returns UNKNOWN when nothing matches. GetNearestTimeElement walks one of the
 * lists in order and returns the entry closest to a target, and can report whether the match was
 * exact. All of these are static members shared by every caller, and the collections stay mutable
 * after type initialization.
 */
using GaltaLio.Models;
using System.Collections.Generic;
using System.Linq;

namespace GaltaLio.Factories
{
    /// <summary>
    /// Has no instance state. Every lookup reads the shared TimeValues dictionary, so any change to
    /// it affects every caller at once.
    /// </summary>
    public static class TimeElementFactory
    {
        /// <summary>
        /// Source table for every lookup in this class. The collection initializer calls Add for
        /// each pair, so a repeated key throws during type initialization and makes the whole class
        /// unusable. Readonly only fixes the reference: entries can still be added or replaced at
        /// runtime. Mixed durations are stored in one finer unit, such as SEC_1_MS_500 as MS 1500
        /// and HOUR_3_MIN_30 as MIN 210. Most non-duration entries, INACTIVE and CUSTOM among them,
        /// share a zero-millisecond value. MEMORY is the exception and uses SEC 1000000.
        /// </summary>
        public static readonly Dictionary<TimeElement, TimeValue> TimeValues = new Dictionary<TimeElement, TimeValue>()
        {
            #region Special values

            { TimeElement.INACTIVE, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_Alarm, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_AlarmAndChirp, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_ArmedStatus, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_CommunicationLoss, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_GsmJammingIndicator, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_PowerSupplyFault, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.NODISABLE, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_NO, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_MENU, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_HOME, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_DURESS, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_ALARM_SILENCE, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.ALWAYS_EMERGENCY, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.BELLOUT, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.SIRENOUT, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.FLASHING, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.DISARM, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.FIREOUT, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.STROBEOUT, new TimeValue(TimeValue.TimeType.MS, 0) },
            { TimeElement.MEMORY, new TimeValue(TimeValue.TimeType.SEC, 1000000) }, // 1 000 000 seconds
            { TimeElement.CUSTOM, new TimeValue(TimeValue.TimeType.MS, 0) },

            #endregion

            #region Millisecond

            { TimeElement.MS_10, new TimeValue(TimeValue.TimeType.MS, 10) },
            { TimeElement.MS_50, new TimeValue(TimeValue.TimeType.MS, 50) },
            { TimeElement.MS_100, new TimeValue(TimeValue.TimeType.MS, 100) },
            { TimeElement.MS_200, new TimeValue(TimeValue.TimeType.MS, 200) },
            { TimeElement.MS_250, new TimeValue(TimeValue.TimeType.MS, 250) },
            { TimeElement.MS_300, new TimeValue(TimeValue.TimeType.MS, 300) },
            { TimeElement.MS_350, new TimeValue(TimeValue.TimeType.MS, 350) },
            { TimeElement.MS_400, new TimeValue(TimeValue.TimeType.MS, 400) },
            { TimeElement.MS_500, new TimeValue(TimeValue.TimeType.MS, 500) },
            { TimeElement.MS_750, new TimeValue(TimeValue.TimeType.MS, 750) },

            #endregion

            #region Second

            { TimeElement.SEC_1, new TimeValue(TimeValue.TimeType.SEC, 1) },
            { TimeElement.SEC_1_MS_500, new TimeValue(TimeValue.TimeType.MS, 1500) }, // 1s 500ms
            { TimeElement.SEC_2, new TimeValue(TimeValue.TimeType.SEC, 2) },
            { TimeElement.SEC_3, new TimeValue(TimeValue.TimeType.SEC, 3) },
            { TimeElement.SEC_5, new TimeValue(TimeValue.TimeType.SEC, 5) },
            { TimeElement.SEC_7, new TimeValue(TimeValue.TimeType.SEC, 7) },
            { TimeElement.SEC_10, new TimeValue(TimeValue.TimeType.SEC, 10) },
            { TimeElement.SEC_15, new TimeValue(TimeValue.TimeType.SEC, 15) },
            { TimeElement.SEC_20, new TimeValue(TimeValue.TimeType.SEC, 20) },
            { TimeElement.SEC_30, new TimeValue(TimeValue.TimeType.SEC, 30) },
            { TimeElement.SEC_45, new TimeValue(TimeValue.TimeType.SEC, 45) },

            #endregion

            #region Minute

            { TimeElement.MIN_1, new TimeValue(TimeValue.TimeType.MIN, 1) },
            { TimeElement.MIN_1_SEC_10, new TimeValue(TimeValue.TimeType.SEC, 70) }, // 1 min 10 sec
            { TimeElement.MIN_1_SEC_30, new TimeValue(TimeValue.TimeType.SEC, 90) }, // 1 min 30 sec
            { TimeElement.MIN_2, new TimeValue(TimeValue.TimeType.MIN, 2) },
            { TimeElement.MIN_2_SEC_30, new TimeValue(TimeValue.TimeType.SEC, 150) }, // 2 min 30 sec
            { TimeElement.MIN_3, new TimeValue(TimeValue.TimeType.MIN, 3) },
            { TimeElement.MIN_4, new TimeValue(TimeValue.TimeType.MIN, 4) },
            { TimeElement.MIN_5, new TimeValue(TimeValue.TimeType.MIN, 5) },
            { TimeElement.MIN_10, new TimeValue(TimeValue.TimeType.MIN, 10) },
            { TimeElement.MIN_15, new TimeValue(TimeValue.TimeType.MIN, 15) },
            { TimeElement.MIN_20, new TimeValue(TimeValue.TimeType.MIN, 20) },
            { TimeElement.MIN_30, new TimeValue(TimeValue.TimeType.MIN, 30) },
            { TimeElement.MIN_45, new TimeValue(TimeValue.TimeType.MIN, 45) },

            #endregion

            #region Hours

            { TimeElement.HOUR_1, new TimeValue(TimeValue.TimeType.HOUR, 1) },
            { TimeElement.HOUR_1_MIN_30, new TimeValue(TimeValue.TimeType.MIN, 90) }, // 1 hours 30 min
            { TimeElement.HOUR_2, new TimeValue(TimeValue.TimeType.HOUR, 2) },
            { TimeElement.HOUR_3, new TimeValue(TimeValue.TimeType.HOUR, 3) },
            { TimeElement.HOUR_4, new TimeValue(TimeValue.TimeType.HOUR, 4) },
            { TimeElement.HOUR_5, new TimeValue(TimeValue.TimeType.HOUR, 5) },
            { TimeElement.HOUR_6, new TimeValue(TimeValue.TimeType.HOUR, 6) },
            { TimeElement.HOUR_7, new TimeValue(TimeValue.TimeType.HOUR, 7) },
            { TimeElement.HOUR_8, new TimeValue(TimeValue.TimeType.HOUR, 8) },
            { TimeElement.HOUR_10, new TimeValue(TimeValue.TimeType.HOUR, 10) },
            { TimeElement.HOUR_12, new TimeValue(TimeValue.TimeType.HOUR, 12) },
            { TimeElement.HOUR_15, new TimeValue(TimeValue.TimeType.HOUR, 15) },
            { TimeElement.HOUR_16, new TimeValue(TimeValue.TimeType.HOUR, 16) },
            { TimeElement.HOUR_18, new TimeValue(TimeValue.TimeType.HOUR, 18) },
            { TimeElement.HOUR_23, new TimeValue(TimeValue.TimeType.HOUR, 23) },
            { TimeElement.HOUR_24, new TimeValue(TimeValue.TimeType.HOUR, 24) },

            #endregion

            #region Days

            { TimeElement.DAY_1, new TimeValue(TimeValue.TimeType.DAY, 1) },
            { TimeElement.DAY_2, new TimeValue(TimeValue.TimeType.DAY, 2) },
            { TimeElement.DAY_3, new TimeValue(TimeValue.TimeType.DAY, 3) },
            { TimeElement.DAY_4, new TimeValue(TimeValue.TimeType.DAY, 4) },
            { TimeElement.DAY_5, new TimeValue(TimeValue.TimeType.DAY, 5) },
            { TimeElement.DAY_6, new TimeValue(TimeValue.TimeType.DAY, 6) },
            { TimeElement.DAY_7, new TimeValue(TimeValue.TimeType.DAY, 7) },
            { TimeElement.MS_15, new TimeValue(TimeValue.TimeType.MS, 15) },
            { TimeElement.SEC_4, new TimeValue(TimeValue.TimeType.SEC, 4) },
            { TimeElement.SEC_8, new TimeValue(TimeValue.TimeType.SEC, 8) },
            { TimeElement.SEC_16, new TimeValue(TimeValue.TimeType.SEC, 16) },
            { TimeElement.SEC_32, new TimeValue(TimeValue.TimeType.SEC, 32) },
            { TimeElement.MIN_25, new TimeValue(TimeValue.TimeType.MIN, 25) },
            { TimeElement.SEC_25, new TimeValue(TimeValue.TimeType.SEC, 25) },
            { TimeElement.SEC_35, new TimeValue(TimeValue.TimeType.SEC, 35) },
            { TimeElement.SEC_40, new TimeValue(TimeValue.TimeType.SEC, 40) },
            { TimeElement.MIN_4_SEC_30, new TimeValue(TimeValue.TimeType.SEC, 270) },
            { TimeElement.MIN_7, new TimeValue(TimeValue.TimeType.MIN, 7) },
            { TimeElement.MIN_8, new TimeValue(TimeValue.TimeType.MIN, 8) },
            { TimeElement.MIN_11, new TimeValue(TimeValue.TimeType.MIN, 11) },
            { TimeElement.MIN_13_SEC_20, new TimeValue(TimeValue.TimeType.SEC, 800) },
            { TimeElement.HOUR_3_MIN_30, new TimeValue(TimeValue.TimeType.MIN, 210) },
            { TimeElement.HOUR_11, new TimeValue(TimeValue.TimeType.HOUR, 11) },
            { TimeElement.HOUR_9, new TimeValue(TimeValue.TimeType.HOUR, 9) },
            { TimeElement.HOUR_14, new TimeValue(TimeValue.TimeType.HOUR, 14) },
            { TimeElement.HOUR_19, new TimeValue(TimeValue.TimeType.HOUR, 19) },
            { TimeElement.HOUR_20, new TimeValue(TimeValue.TimeType.HOUR, 20) },
            { TimeElement.SEC_1_MS_100, new TimeValue(TimeValue.TimeType.MS, 1100) },
            { TimeElement.SEC_1_MS_700, new TimeValue(TimeValue.TimeType.MS, 1700) },
            { TimeElement.SEC_1_MS_800, new TimeValue(TimeValue.TimeType.MS, 1800) },
            { TimeElement.SEC_2_MS_100, new TimeValue(TimeValue.TimeType.MS, 2100) },
            { TimeElement.SEC_2_MS_200, new TimeValue(TimeValue.TimeType.MS, 2200) },
            { TimeElement.SEC_2_MS_500, new TimeValue(TimeValue.TimeType.MS, 2500) },
            { TimeElement.SEC_2_MS_600, new TimeValue(TimeValue.TimeType.MS, 2600) },
            { TimeElement.SEC_2_MS_800, new TimeValue(TimeValue.TimeType.MS, 2800) },
            { TimeElement.SEC_2_MS_900, new TimeValue(TimeValue.TimeType.MS, 2900) },
            { TimeElement.SEC_3_MS_100, new TimeValue(TimeValue.TimeType.MS, 3100) },
            { TimeElement.SEC_3_MS_300, new TimeValue(TimeValue.TimeType.MS, 3300) },
            { TimeElement.SEC_3_MS_400, new TimeValue(TimeValue.TimeType.MS, 3400) },
            { TimeElement.SEC_3_MS_500, new TimeValue(TimeValue.TimeType.MS, 3500) },
            { TimeElement.MS_150, new TimeValue(TimeValue.TimeType.MS, 150) },
            { TimeElement.MS_600, new TimeValue(TimeValue.TimeType.MS, 600) },
            { TimeElement.MS_700, new TimeValue(TimeValue.TimeType.MS, 700) },
            { TimeElement.MS_800, new TimeValue(TimeValue.TimeType.MS, 800) },
            { TimeElement.MS_900, new TimeValue(TimeValue.TimeType.MS, 900) },
            { TimeElement.SEC_1_MS_200, new TimeValue(TimeValue.TimeType.MS, 1200) },
            { TimeElement.SEC_1_MS_900, new TimeValue(TimeValue.TimeType.MS, 1900) },
            { TimeElement.HOUR_17, new TimeValue(TimeValue.TimeType.HOUR, 17) },

            #endregion
        };

        #region Element lists

        #region WatchdogElements

        /// <summary>
        /// Choices from MIN_1 to HOUR_4, listed in increasing duration by their amounts. There is
        /// no CUSTOM or INACTIVE entry. When a target compares greater than every entry,
        /// GetNearestTimeElement falls through to keys.Last(), which is HOUR_4 here.
        /// </summary>
        public static ICollection<TimeElement> WatchdogElements = new List<TimeElement>
        {
            TimeElement.MIN_1,
            TimeElement.MIN_2,
            TimeElement.MIN_3,
            TimeElement.MIN_4,
            TimeElement.MIN_5,
            TimeElement.MIN_10,
            TimeElement.MIN_15,
            TimeElement.MIN_20,
            TimeElement.MIN_30,
            TimeElement.MIN_45,
            TimeElement.HOUR_1,
            TimeElement.HOUR_1_MIN_30,
            TimeElement.HOUR_2,
            TimeElement.HOUR_3,
            TimeElement.HOUR_4,
        };

        #endregion

        #region SubsequentConnectionsIntervalCellularElements

        /// <summary>
        /// Ascending from MIN_1_SEC_10 to MIN_20, with CUSTOM last. The list holds the same entries
        /// in the same order as SubsequentConnectionsIntervalEthernetElements, but it is a separate
        /// List instance, so changing one does not change the other.
        /// </summary>
        public static ICollection<TimeElement> SubsequentConnectionsIntervalCellularElements = new List<TimeElement>
        {
            TimeElement.MIN_1_SEC_10,
            TimeElement.MIN_1_SEC_30,
            TimeElement.MIN_2,
            TimeElement.MIN_3,
            TimeElement.MIN_5,
            TimeElement.MIN_10,
            TimeElement.MIN_15,
            TimeElement.MIN_20,
            TimeElement.CUSTOM,
        };

        #endregion

        #region DualPathFrequencyOfSendingDeviceStatusReports

        /// <summary>
        /// Ascending from SEC_20 to DAY_3, with CUSTOM last. The field is not readonly and the List
        /// is mutable. Reassigning the field or editing it changes the choices for every later
        /// reader. Its entries match DualPathConnectivityTestPeriodBackupChannel, which is a
        /// separate instance.
        /// </summary>
        public static ICollection<TimeElement> DualPathFrequencyOfSendingDeviceStatusReports = new List<TimeElement>
        {
            TimeElement.SEC_20,
            TimeElement.SEC_30,
            TimeElement.SEC_45,
            TimeElement.MIN_1,
            TimeElement.MIN_1_SEC_10,
            TimeElement.MIN_1_SEC_30,
                        TimeElement.MIN_2,
            TimeElement.MIN_3,
            TimeElement.MIN_5,
            TimeElement.MIN_10,
            TimeElement.MIN_15,
            TimeElement.MIN_20,
            TimeElement.MIN_30,
            TimeElement.HOUR_1,
            TimeElement.HOUR_1_MIN_30,
            TimeElement.HOUR_2,
            TimeElement.HOUR_4,
            TimeElement.HOUR_8,
            TimeElement.HOUR_10,
            TimeElement.HOUR_12,
            TimeElement.HOUR_15,
            TimeElement.HOUR_16,
            TimeElement.HOUR_18,
            TimeElement.DAY_1,
            TimeElement.DAY_2,
            TimeElement.DAY_3,
            TimeElement.CUSTOM,
        };

        #endregion

        #region SubsequentConnectionsIntervalEthernetElements

        /// <summary>
        /// Same entries and order as the cellular interval list, held in a separate instance.
        /// CUSTOM sits last, so GetNearestTimeElement reaches it through keys.Last() when no
        /// earlier entry stops the scan.
        /// </summary>
        public static ICollection<TimeElement> SubsequentConnectionsIntervalEthernetElements = new List<TimeElement>
        {
            TimeElement.MIN_1_SEC_10,
            TimeElement.MIN_1_SEC_30,
            TimeElement.MIN_2,
            TimeElement.MIN_3,
            TimeElement.MIN_5,
            TimeElement.MIN_10,
            TimeElement.MIN_15,
            TimeElement.MIN_20,
            TimeElement.CUSTOM,
        };

        #endregion

        #region SubsequentConnectionsIntervalWiFiElements

        /// <summary>
        /// The widest of the subsequent-connection lists. It adds SEC_10 through MIN_1 in front of
        /// the entries shared with the cellular and Ethernet lists, and still ends with CUSTOM.
        /// </summary>
        public static ICollection<TimeElement> SubsequentConnectionsIntervalWiFiElements = new List<TimeElement>
        {
            TimeElement.SEC_10,
            TimeElement.SEC_15,
            TimeElement.SEC_20,
            TimeElement.SEC_30,
            TimeElement.SEC_45,
            TimeElement.MIN_1,
            TimeElement.MIN_1_SEC_10,
            TimeElement.MIN_1_SEC_30,
            TimeElement.MIN_2,
            TimeElement.MIN_3,
            TimeElement.MIN_5,
            TimeElement.MIN_10,
            TimeElement.MIN_15,
            TimeElement.MIN_20,
            TimeElement.CUSTOM,
        };

        #endregion

        #region DualPathConnectivityTestPeriodBackupChannel

        /// <summary>
        /// Ascending from SEC_20 to DAY_3 and ending with CUSTOM. It is a distinct List holding the
        /// same sequence as DualPathFrequencyOfSendingDeviceStatusReports.
        /// </summary>
        public static ICollection<TimeElement> DualPathConnectivityTestPeriodBackupChannel = new List<TimeElement>
        {
            TimeElement.SEC_20,
            TimeElement.SEC_30,
            TimeElement.SEC_45,
            TimeElement.MIN_1,
            TimeElement.MIN_1_SEC_10,
            TimeElement.MIN_1_SEC_30,
            TimeElement.MIN_2,
            TimeElement.MIN_3,
            TimeElement.MIN_5,
            TimeElement.MIN_10,
            TimeElement.MIN_15,
            TimeElement.MIN_20,
            TimeElement.MIN_30,
            TimeElement.HOUR_1,
            TimeElement.HOUR_1_MIN_30,
            TimeElement.HOUR_2,
            TimeElement.HOUR_4,
            TimeElement.HOUR_8,
            TimeElement.HOUR_10,
            TimeElement.HOUR_12,
            TimeElement.HOUR_15,
            TimeElement.HOUR_16,
            TimeElement.HOUR_18,
            TimeElement.DAY_1,
            TimeElement.DAY_2,
            TimeElement.DAY_3,
            TimeElement.CUSTOM,
        };

        #endregion

        #region SignalTimeElements

        /// <summary>
        /// The only list reaching below one second, starting at MS_50 and climbing to MIN_1_SEC_30,
        /// with CUSTOM last. Its sub-second entries are stored in the MS unit, while later entries
        /// use SEC or MIN.
        /// </summary>
        public static ICollection<TimeElement> SignalTimeElements = new List<TimeElement>
        {
            TimeElement.MS_50,
            TimeElement.MS_100,
            TimeElement.MS_250,
            TimeElement.MS_300,
            TimeElement.MS_350,
            TimeElement.MS_400,
            TimeElement.MS_500,
            TimeElement.MS_750,
            TimeElement.SEC_1,
            TimeElement.SEC_2,
            TimeElement.SEC_5,
            TimeElement.SEC_10,
            TimeElement.SEC_15,
            TimeElement.SEC_20,
            TimeElement.SEC_30,
            TimeElement.SEC_45,
            TimeElement.MIN_1,
            TimeElement.MIN_1_SEC_10,
            TimeElement.MIN_1_SEC_30,
            TimeElement.CUSTOM,
        };

        #endregion

        #region BackupServerDisconnectTimeElements

        /// <summary>
        /// Starts with INACTIVE, whose table value is MS 0, then climbs from SEC_15 to HOUR_24 and
        /// ends with CUSTOM. Because INACTIVE sits first, it becomes the initial prev candidate in
        /// GetNearestTimeElement when searching this list.
        /// </summary>
        public static ICollection<TimeElement> BackupServerDisconnectTimeElements = new List<TimeElement>
        {
            TimeElement.INACTIVE,
            TimeElement.SEC_15,
            TimeElement.SEC_20,
            TimeElement.SEC_30,
            TimeElement.SEC_45,
            TimeElement.MIN_1,
            TimeElement.MIN_1_SEC_10,
            TimeElement.MIN_1_SEC_30,
            TimeElement.MIN_2,
            TimeElement.MIN_3,
            TimeElement.MIN_4,
            TimeElement.MIN_5,
            TimeElement.MIN_10,
            TimeElement.MIN_15,
            TimeElement.MIN_20,
            TimeElement.MIN_30,
            TimeElement.MIN_45,
            TimeElement.HOUR_1,
            TimeElement.HOUR_2,
            TimeElement.HOUR_4,
            TimeElement.HOUR_6,
            TimeElement.HOUR_12,
            TimeElement.HOUR_24,
            TimeElement.CUSTOM,
        };

        #endregion

        #region BackupServerDisconnectAfterWiFiTimeElements

        /// <summary>
        /// Like BackupServerDisconnectTimeElements, but the timed entries start at MIN_1_SEC_10, so
        /// the shorter second-based choices are absent. INACTIVE stays first and CUSTOM last.
        /// </summary>
        public static ICollection<TimeElement> BackupServerDisconnectAfterWiFiTimeElements = new List<TimeElement>
        {
            TimeElement.INACTIVE,
            TimeElement.MIN_1_SEC_10,
            TimeElement.MIN_1_SEC_30,
            TimeElement.MIN_2,
            TimeElement.MIN_3,
            TimeElement.MIN_4,
            TimeElement.MIN_5,
            TimeElement.MIN_10,
            TimeElement.MIN_15,
            TimeElement.MIN_20,
            TimeElement.MIN_30,
            TimeElement.MIN_45,
            TimeElement.HOUR_1,
            TimeElement.HOUR_2,
            TimeElement.HOUR_4,
            TimeElement.HOUR_6,
            TimeElement.HOUR_12,
            TimeElement.HOUR_24,
            TimeElement.CUSTOM,
        };

        #endregion
        #region DeviceDelayTimeElements

        /// <summary>
        /// Ascending from SEC_1 to MIN_15, with gaps such as no MIN_10, and CUSTOM last. A target
        /// that falls between two listed entries is snapped by GetNearestTimeElement to whichever
        /// of the two is closer in ValueInMS.
        /// </summary>
        public static ICollection<TimeElement> DeviceDelayTimeElements = new List<TimeElement>
        {
            TimeElement.SEC_1,
            TimeElement.SEC_5,
            TimeElement.SEC_7,
            TimeElement.SEC_10,
            TimeElement.SEC_15,
            TimeElement.SEC_20,
            TimeElement.SEC_30,
            TimeElement.SEC_45,
            TimeElement.MIN_1,
            TimeElement.MIN_1_SEC_30,
            TimeElement.MIN_2,
            TimeElement.MIN_3,
            TimeElement.MIN_5,
            TimeElement.MIN_15,
            TimeElement.CUSTOM,
        };

        #endregion
        #endregion

        /// <summary>
        /// Exact lookup by unit and amount. It builds a TimeValue from the arguments and compares
        /// it with each table value through TimeValue's == operator. It returns UNKNOWN when no
        /// entry matches.
        /// </summary>
        public static TimeElement GetTimeElement(TimeValue.TimeType type, double value)
        {
            // A fresh TimeValue is built only so it can be compared with the stored values.
            // Whether a MS 1000 request matches the SEC 1 entry depends entirely on how TimeValue
            // defines ==.
            TimeValue searchElem = new TimeValue(type, value);

            // Any is checked first so that the following First call cannot throw
            // InvalidOperationException on a miss. The table is therefore scanned twice when a
            // match exists.
            if (!TimeValues.Any(e => e.Value == searchElem))
            {
                // UNKNOWN has no entry in TimeValues, so callers can tell a miss apart from every
                // real element.
                return TimeElement.UNKNOWN;
            }

            // If several entries compare equal, the key returned is the first one in the
            // dictionary's enumeration order.
            return TimeValues.First(e => e.Value == searchElem).Key;
        }

        /// <summary>
        /// Lookup by duration alone. It compares ValueInMS with a tolerance of 0.01, so a request
        /// stored in one unit can match an entry stored in another, provided the two ValueInMS
        /// values agree.
        /// </summary>
        public static TimeElement GetTimeElement(TimeValue value)
        {
            // The 0.01 tolerance absorbs floating-point noise in the double ValueInMS values. Two
            // values count as the same only if they differ by less than a hundredth.
            if (!TimeValues.Any(e =>  { return System.Math.Abs((e.Value.ValueInMS - value.ValueInMS)) < 0.01; }))
            {
                // A value with no entry within tolerance yields UNKNOWN rather than the nearest
                // entry. Use GetNearestTimeElement when snapping is wanted.
                return TimeElement.UNKNOWN;
            }

            // Many entries share a zero value, among them INACTIVE, ALWAYS, CUSTOM and DISARM. A
            // zero input therefore returns whichever of them the dictionary enumerates first, not
            // a specific one.
            return TimeValues.First(e => { return System.Math.Abs((e.Value.ValueInMS - value.ValueInMS)) < 0.01; }).Key;
        }

        /// <summary>
        /// Snaps a target to an entry of keys, which is expected to run in ascending duration. It
        /// returns the key whose value equals the target, or else the closer of the last key below
        /// it and the first key above it. When nothing compares greater, it returns keys.Last().
        /// The keys sequence is enumerated up to three times, through First, the loop and Last.
        /// </summary>
        public static TimeElement GetNearestTimeElement(IEnumerable<TimeElement> keys, TimeValue element, out bool foundExact)
        {
            // The flag is set to true only on the early return from the equality branch. Every
            // other exit leaves it false.
            foundExact = false;

            // The first key is the fallback lower neighbour when the very first present entry
            // already exceeds the target. An empty keys sequence makes First throw
            // InvalidOperationException.
            TimeElement prev = keys.First();

            // Walks the keys in the order the caller supplied. The early exits assume ascending
            // values, so an unsorted list can stop at an entry that is not the closest.
            foreach (TimeElement i in keys)
            {
                // Keys with no table entry, such as UNKNOWN, are skipped without becoming prev. A
                // later distance calculation can therefore never use them, unless one happens to
                // be the very first key.
                if (TimeValues.ContainsKey(i))
                {
                    // Equality uses TimeValue's == operator, not the ValueInMS tolerance used in
                    // GetTimeElement(TimeValue). An exact match wins before any distance is
                    // compared.
                    if (TimeValues[i] == element)
                    {
                        // Tells callers that the target already matched an entry in the list, as
                        // opposed to being rounded to one.
                        foundExact = true;
                        // Returning here leaves the rest of the list unread, so a later equal
                        // entry is never reported.
                        return i;
                    }

                    // The first key whose value compares greater than the target marks the point
                    // to stop. The target then lies between prev and i.
                    if (TimeValues[i] > element)
                    {
                        // Distance from the target up to the larger neighbour, measured in
                        // ValueInMS so that entries stored in different units compare on one
                        // scale.
                        double next = System.Math.Abs(TimeValues[i].ValueInMS - element.ValueInMS);
                        // Distance from the target down to the last present key seen. When i is
                        // the first present key, prev equals i and both distances are the same.
                        double prev2 = System.Math.Abs(TimeValues[prev].ValueInMS - element.ValueInMS);

                        // A tie goes to the smaller neighbour because the test is strict. For
                        // example, with prev at 30000 ms, i at 45000 ms and a target of 40000 ms,
                        // the distances are 10000 and 5000, so i is returned. A target of 37500 ms
                        // gives 7500 and 7500, so prev is returned.
                        return next < prev2 ? i : prev;
                    }

                    // Only keys present in the table and not greater than the target advance prev.
                    // This keeps it the closest known lower neighbour for the next step.
                    prev = i;
                }
            }

            // Reached when no present key compared greater than the target, so the list's final
            // element is returned, whether or not it lies near the target. In lists ending with
            // CUSTOM this yields CUSTOM, unless CUSTOM's MS 0 compares greater than the target and
            // stops the loop earlier.
            return keys.Last();
        }

        /// <summary>
        /// Convenience overload for callers that only need the element. It discards the exactness
        /// flag produced by the full overload.
        /// </summary>
        public static TimeElement GetNearestTimeElement(IEnumerable<TimeElement> keys, TimeValue.TimeType type, double value)
        {
            // Only satisfies the out parameter. Its value is never read after the call.
            bool foundExact;
            // Delegates to the four-argument overload, so the unit-and-amount form and the
            // TimeValue form share the same nearest-match logic.
            return GetNearestTimeElement(keys, type, value, out foundExact);
        }

        /// <summary>
        /// Wraps a unit and amount into a TimeValue and passes it on. foundExact comes unchanged
        /// from the TimeValue overload.
        /// </summary>
        public static TimeElement GetNearestTimeElement(IEnumerable<TimeElement> keys, TimeValue.TimeType type, double value, out bool foundExact)
        {
            // The new TimeValue is the target compared against the list entries. Its ValueInMS
            // drives the distance calculations, and its == and > operators drive the early exits.
            TimeValue element = new TimeValue(type, value);
            // Returns whatever the TimeValue overload chooses, including keys.Last() when the
            // target compares larger than every entry present in the list.
            return GetNearestTimeElement(keys, element, out foundExact);
        }
    }
}
