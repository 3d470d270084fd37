/*
 * Loads an XML event-definitions document and then tailors it to one device: event lists are
 * indexed by their class, each event type is kept or dropped by the device type's name, named
 * detail lists and extra-data schemes are resolved and merged, event counts are derived from the
 * device's capability counts, and key/value settings are copied into a dictionary. Deserialize
 * rebuilds all state in one pass, then GetSetting reads the resulting Settings. The named
 * EventDetailsList entries are shared: merges write the merged list back into them, so an event
 * type processed later sees the details merged by earlier ones.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.XmlEventsSettings;
using NLog;

namespace GaltaLio.Domain.Device.Events
{
    /// <summary>
    ///  Deserializes the "Events_prototype_?.xml", and is the base class of the "Monitoring (sector) events" dictionary (list).
    ///  The file name itself was left "Event_prototype_1.xml" for compatibility reasons, and the class names were too.
    /// </summary>
    public class XmlDeviceEvents
    {
        /// <summary>
        /// Monitoring(sector) event classes index.
        /// </summary>
        [XmlIgnore] public Dictionary<MonitorEventClass, int> EventClassIndex;

        /// <summary>
        /// Logger instance.
        /// </summary>
        [XmlIgnore] private readonly Logger _logger;

        /// <summary>
        /// List of extra data schemes.
        /// </summary>
        [XmlArray(nameof(SettingsList))]
        [XmlArrayItem(typeof(Setting), ElementName = "Setting")]
        public List<Setting> SettingsList { get; set; }

        /// <summary>
        /// List of monitoring (sector) event classes.
        /// </summary>
        [XmlArray(nameof(EventsLists))]
        [XmlArrayItem(typeof(EventsList), ElementName = "EventsList")]
        public List<EventsList> EventsLists { get; set; }

        /// <summary>
        /// List of monitoring (sector) event details.
        /// </summary>
        [XmlArray(nameof(EventDetailsLists))]
        [XmlArrayItem(typeof(EventDetailsList), ElementName = "EventDetailsList")]
        public List<EventDetailsList> EventDetailsLists { get; set; }

        /// <summary>
        /// List of extra data schemes.
        /// </summary>
        [XmlArray(nameof(ExtraDataSchemes))]
        [XmlArrayItem(typeof(ExtraDataScheme), ElementName = "ExtraDataScheme")]
        public List<ExtraDataScheme> ExtraDataSchemes { get; set; }

        /// <summary>
        /// Miscellaneous settings.
        /// </summary>
        [XmlIgnore] public Dictionary<string, string> Settings { get; set; }

        /// <summary>
        /// C'tor.
        /// </summary>
        public XmlDeviceEvents()
        {
            // Runs before the logger is assigned, so every collection is non-null from
            // construction on; a fresh instance is also what Deserialize falls back to when
            // parsing fails.
            Initialize();

            _logger = LogManager.GetCurrentClassLogger();
        }

        /// <summary>
        /// Initialize data.
        /// </summary>
        private void Initialize()
        {
            // Called from the constructor and again at the start of Deserialize, so a reused
            // instance loses the EventClassIndex and Settings of an earlier load; the four
            // serialized lists are replaced right after in Deserialize anyway.
            EventsLists = new List<EventsList>();
            EventClassIndex = new Dictionary<MonitorEventClass, int>();
            EventDetailsLists = new List<EventDetailsList>();
            ExtraDataSchemes = new List<ExtraDataScheme>();
            SettingsList = new List<Setting>();
            Settings = new Dictionary<string, string>();
        }

        /// <summary>
        /// Merges two lists.
        /// </summary>
        /// <param name="baseList0">Source list.</param>
        /// <param name="addList0">List to add.</param>
        /// <returns>New merged list.</returns>
        private List<EventDetail> MergeDetails(List<EventDetail> baseList0, List<EventDetail> addList0)
        {
            // Both inputs are copied and sorted by Number, so the callers' lists keep their order;
            // OrderBy is stable, so entries with equal numbers stay in their original order.
            var baseList = baseList0.OrderBy(x => x.Number).ToList();
            var addList = addList0.OrderBy(x => x.Number).ToList();

            var mergeList = new List<EventDetail>();

            var iBase = 0;
            var iAdd = 0;

            // Two-pointer merge: each pass takes the head with the smaller Number, and when both
            // heads have the same Number the added entry wins.
            var notDone = true;
            while (notDone)
            {
                var baseActive = (iBase < baseList.Count);
                var addActive = (iAdd < addList.Count);

                if (baseActive || addActive)
                {
                    // Once the base list is used up, the rest of the added entries are appended as
                    // they are.
                    if (!baseActive)
                    {
                        mergeList.Add(addList[iAdd]);
                        iAdd++;
                        continue;
                    }

                    // Once the added list is used up, the rest of the base entries are appended as
                    // they are.
                    if (!addActive)
                    {
                        mergeList.Add(baseList[iBase]);
                        iBase++;
                        continue;
                    }

                    if (baseList[iBase].Number < addList[iAdd].Number)
                    {
                        mergeList.Add(baseList[iBase]);
                        iBase++;
                        continue;
                    }

                    if (baseList[iBase].Number > addList[iAdd].Number)
                    {
                        mergeList.Add(addList[iAdd]);
                        iAdd++;
                        continue;
                    }

                    // Equal numbers: the added entry replaces the base entry, or removes it when
                    // its Delete flag is set. Example: base 1, 2, 4 with added 2 and 3 gives 1,
                    // added 2, 3, 4; with Delete set on the added 2 the result is 1, 3, 4.
                    if (!addList[iAdd].Delete)
                        mergeList.Add(addList[iAdd]);
                    iBase++;
                    iAdd++;
                } 
                else
                    notDone = false;
            }
            
            return mergeList;
        }

        /// <summary>
        /// Get number of capabilities of a certain type.
        /// </summary>
        /// <param name="select">Capability type.</param>
        /// <param name="counts">Device counts structure.</param>
        /// <returns>Resulting capabilities count.</returns>
        private int GetCaps(CapsSelect select, DeviceCounts counts)
        {
            // Starts at 1, so any CapsSelect value the switch doesn't list yields a count of 1.
            var caps = 1;

            switch (select)
            {
                // Each case reads one field of the device's DeviceCounts, as set in the device
                // model's constructor.
                case CapsSelect.InputCount:
                    caps = counts.WiredInputs;
                    break;
                case CapsSelect.OutputCount:
                    caps = counts.WiredOutputs;
                    break;
                case CapsSelect.PartitionCount:
                    caps = counts.Partitions;
                    break;
                case CapsSelect.RemoteDeviceCaps:
                    caps = counts.WirelessInputsDetectorsPircam;
                    break;
                case CapsSelect.WirelessOutputCount:
                    caps = counts.WirelessOutputs;
                    break;
            }

            return caps;
        }
        
        /// <summary>
        /// Read monitoring (sector events from a XML string.
        /// </summary>
        /// <param name="text">XML string.</param>
        /// <param name="device">Device instance.</param>
        public void Deserialize(string text, IDevice device)
        {
            var serializer = new XmlSerializer((typeof(XmlDeviceEvents)));

            var deviceType = device.Type;
            var deviceTypeStr = deviceType.ToString();

            using (var reader = new StringReader(text))
            {
                // Clears EventClassIndex and Settings so nothing from an earlier load survives.
                Initialize();

                // If deserialization throws, the catch only logs and this empty instance is used
                // instead, leaving the object with empty lists and only the default
                // ResourceCategoryPrefix setting.
                var eventsSettings = new XmlDeviceEvents();
                try
                {
                    // With DTD processing prohibited and no resolver, a document that contains a
                    // DTD makes the reader throw, and the code ends up in the catch below.
                    var xmlSettings = new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };
                    using (var xmlReader = XmlReader.Create(reader, xmlSettings))
                        eventsSettings = serializer.Deserialize(xmlReader) as XmlDeviceEvents;
                }
                catch (Exception e)
                {
                    // XmlSerializer wraps parse errors in an InvalidOperationException, so the
                    // inner message is appended to keep the error detail.
                    var msg = "Cannot load events: " + e.Message;
                    if (e.InnerException != null)
                        msg += " (" + e.InnerException.Message + ")";
                    _logger.Error(msg);
                }

                // The lists are taken over by reference from the deserialized instance, so the
                // edits below change those same objects.
                SettingsList = eventsSettings.SettingsList;
                EventsLists = eventsSettings.EventsLists;
                EventDetailsLists = eventsSettings.EventDetailsLists;
                ExtraDataSchemes = eventsSettings.ExtraDataSchemes;

                // The index of each list in EventsLists is what EventClassIndex stores for its
                // class.
                for (int iList = 0; iList < EventsLists.Count; iList++)
                {
                    var eventsList = EventsLists[iList];
                    var eventClass = eventsList.Class;

                    // A list naming another class in UseEventClass has its own types ignored; its
                    // class is mapped to the index of the named class instead. Example: if list 3
                    // names the class of list 1, its class maps to 1. An unknown enum name
                    // (Enum.Parse is case-sensitive here), or a class not yet indexed by an
                    // earlier list, throws, and the exception is swallowed, so the class gets no
                    // entry.
                    if (eventsList.UseEventClass != null)
                    {
                        // used to implement MERGE events classes
                        try
                        {
                            var useEventClass = (MonitorEventClass)Enum.Parse(typeof(MonitorEventClass), eventsList.UseEventClass);
                            EventClassIndex[eventClass] = EventClassIndex[useEventClass];
                        }
                        catch (Exception)
                        {
                        }
                        continue;
                    }

                    // If two lists share a class, the later one overwrites the earlier index.
                    EventClassIndex[eventClass] = iList;

                    var eventTypes = EventsLists[iList].EventTypes;
                    // Collects only the event types kept for this device; it replaces the list at
                    // the end of the loop.
                    var eventTypes2 = new List<EventType>();

                    for (int i = 0; i < eventTypes.Count; i++)
                    {
                        var eventType = eventTypes[i];

                        var use = true;

                        // Device is a comma-separated list of device type names. When present, the
                        // type is kept only if one entry equals the device type's enum name
                        // exactly; entries are not trimmed. Example: "LX20,LX20S" keeps it for
                        // LX20S and drops it for PX200NB.
                        if (eventType.Device != null)
                        {
                            use = false;

                            var removeList = eventType.Device.Split(',');
                            foreach (var remove in removeList)
                            {
                                if (remove == deviceTypeStr)
                                {
                                    use = true;
                                    break;
                                }
                            }
                        }

                        // DeviceExclude is checked after Device and overrides it: a matching name
                        // drops the type even when Device listed it.
                        if (use && eventType.DeviceExclude != null)
                        {
                            var removeList = eventType.DeviceExclude.Split(',');
                            foreach (var remove in removeList)
                            {
                                if (remove == deviceTypeStr)
                                {
                                    use = false;
                                    break;
                                }
                            }
                        }

                        if (!use)
                            continue;

                        // UseEventDetails names a shared detail list. A count of 0 takes that
                        // list's size. If the type also has details of its own, they are merged
                        // into the shared list and the count becomes the merged size. Example: 10
                        // shared details plus 2 own, one new and one replacing, gives 11 and
                        // EventCount 11. The type then points at the shared list. An unknown name
                        // leaves the type as it is.
                        if (eventType.UseEventDetails != null)
                        {
                            var eventDetails = EventDetailsLists.Find(x => x.Name == eventType.UseEventDetails);
                            if (eventDetails != null)
                            {
                                if (eventType.EventCount == 0)
                                    eventTypes[i].EventCount = eventDetails.EventDetails.Count;

                                if (eventTypes[i].EventDetails.Count > 0)
                                {
                                    eventDetails.EventDetails = MergeDetails(eventDetails.EventDetails, eventTypes[i].EventDetails);
                                    EventsLists[iList].EventTypes[i].EventCount = eventDetails.EventDetails.Count;
                                }

                                eventType.EventDetails = eventDetails.EventDetails;
                            }
                        }

                        // A defined CapsSelect value overrides any count from the XML with the
                        // device's capability count; for PX200NB, InputCount gives 9.
                        if (Enum.IsDefined(typeof(CapsSelect), eventType.CapsCount))
                            eventType.EventCount = GetCaps(eventType.CapsCount, device.Counts);

                        // A count of 0, whether from the XML or from the device counts, becomes 1,
                        // so a kept type has a count of at least 1.
                        if (eventType.EventCount == 0)
                            eventType.EventCount = 1;

                        // The list-level ExtraData is the default, and a type-level value
                        // overrides it whenever it isn't null. Example: list "A" with type ""
                        // gives an empty name, so the type ends up with no extra data.
                        var extraDataSchemeName = "";
                        if (!string.IsNullOrEmpty(EventsLists[iList].ExtraData))
                            extraDataSchemeName = EventsLists[iList].ExtraData;
                        if (eventType.ExtraData != null)
                            extraDataSchemeName = eventType.ExtraData;

                        if (extraDataSchemeName != "" && ExtraDataSchemes.Count > 0)
                        {
                            var extraDataSchemeRaw = ExtraDataSchemes.Find(x => x.Name == extraDataSchemeName);

                            if (extraDataSchemeRaw != null)
                            {
                                // Records the effective scheme name on the type, which may have
                                // come from the list level.
                                eventType.ExtraData = extraDataSchemeName;

                                for (int iExtra = 0; iExtra < extraDataSchemeRaw.ExtraDataList.Count; iExtra++)
                                {
                                    var extra = extraDataSchemeRaw.ExtraDataList[iExtra];

                                    // An extra-data entry resolves its UseEventDetails the same
                                    // way as an event type, merging its own details into the
                                    // shared list.
                                    if (extra.UseEventDetails != null)
                                    {
                                        var extraData = EventDetailsLists.Find(x => x.Name == extra.UseEventDetails);
                                        if (extraData != null)
                                        {
                                            if (extra.EventDetails.Count > 0)
                                                extraData.EventDetails = MergeDetails(extraData.EventDetails, extra.EventDetails);

                                            extraDataSchemeRaw.ExtraDataList[iExtra].EventDetails = extraData.EventDetails;
                                        }

                                        if (extraData != null)
                                            extra.EventDetails = extraData.EventDetails;
                                    }

                                    // The scheme header is copied inside the entry loop, so a
                                    // scheme with no entries leaves the type's ExtraDataScheme
                                    // name, pattern and join unset; entries are appended to the
                                    // type's list.
                                    eventType.ExtraDataScheme.Name = extraDataSchemeRaw.Name;
                                    eventType.ExtraDataScheme.Pattern = extraDataSchemeRaw.Pattern;
                                    eventType.ExtraDataScheme.Join = extraDataSchemeRaw.Join;
                                    eventType.ExtraDataScheme.ExtraDataList.Add(extra);
                                }
                            }
                            else
                                eventType.ExtraData = null;
                        }
                        else
                            eventType.ExtraData = null;

                        eventTypes2.Add(eventType);
                    }

                    EventsLists[iList].EventTypes = eventTypes2;
                }

                if (SettingsList.Count > 0)
                {
                    for (int iSetting = 0; iSetting < SettingsList.Count; iSetting++)
                    {
                        // Entries with a null or empty key are skipped, a null value is stored as
                        // "", and a later duplicate key overwrites an earlier one.
                        var key = SettingsList[iSetting].Key;
                        var val = SettingsList[iSetting].Value;

                        if (key != null && key != "")
                            Settings[key] = val ?? "";
                    }
                }

                // Applies the default prefix when the setting is missing or empty.
                Settings.TryGetValue("ResourceCategoryPrefix", out var t);
                if (string.IsNullOrEmpty(t))
                    Settings["ResourceCategoryPrefix"] = "MonitorEvent_Category_";
            }
        }

        /// <summary>
        /// Get miscellaneous setting value.
        /// </summary>
        /// <param name="key">Setting key.</param>
        /// <returns>Setting value.</returns>
        public string GetSetting(string key)
        {
            // A missing key gives "" rather than an exception; a null key makes the dictionary
            // throw ArgumentNullException.
            if (!Settings.ContainsKey(key))
                return "";

            return Settings[key];
        }
    }
}
