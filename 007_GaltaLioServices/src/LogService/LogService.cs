/*
 * Turns monitor events into localized text LogEvent objects, using event descriptions read from an
 * XML asset for the current device type. LoadEventsListForDevice must run first; until then no
 * class is indexed and GetEventName returns null for any event. GetEventName picks a forward or
 * backward path. Events whose definition has NextFragmentIn >= 0 are multipart: they are buffered
 * in the _last* fields across calls and joined until a zero byte appears in the data or an
 * unrelated event arrives. GetSingleEventName builds the text from resource keys, detail lists,
 * registered name providers and extra-data schemes. Ids come from one counter that starts
 * mid-range, rising forward and falling backward.
 */
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.Events;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Utils;
using NLog;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using GaltaLio.Domain.Monitor.XmlEventsSettings;

namespace GaltaLio.Services.LogService
{
    // класс формирует текстовые события
    public class LogService : ILogService
    {
        // класс "связка" событие+описание
        private class EventDef
        {
            /// <summary>
            /// List part of the pair, taken from the events list indexed for the event's class;
            /// null when the class has no list.
            /// </summary>
            public EventsList eventsList;
            /// <summary>
            /// Matched type entry; null when no entry fits the event's type and number.
            /// </summary>
            public EventType eventType;

            /// <summary>
            /// Takes both parts as they are; either may be null, and later code checks each one
            /// separately.
            /// </summary>
            public EventDef(EventsList eventsList, EventType eventType)
            {
                this.eventsList = eventsList;
                this.eventType = eventType;
            }
        }

        // описани событий для текущего устройства
        private XmlDeviceEvents _deviceEvents;

        /// <summary>
        /// Reads the XML event description file named by the device properties.
        /// </summary>
        private readonly IAssetsService _assetsService;

        // текущий тип устройства
        private DeviceType _currentDeviceType;

        // текущий набор свойств устройства
        private DeviceSupportedProperties _support;

        // реестр провайдеров дополнительных имен для событий
        // например, для пользователя номер задается пользователем, но описание - его имя
        private Dictionary<string, Func<int, string>> NamesSource;

        // внутренний счетчик событий
        private int _eventNumber;

        // данные последнего события
        private MonitorEventBase _lastMonitorEvent;
        /// <summary>
        /// Parameters of the buffered multipart event; Join merges later fragments into this
        /// object, so it holds the combined data.
        /// </summary>
        private EventNameParams _lastEventParams;
        /// <summary>
        /// Definition of the first buffered fragment; it stays fixed while fragments are joined.
        /// </summary>
        private EventDef _lastEventDef;
        /// <summary>
        /// Read only by the backward path; it is "" whenever nothing is buffered.
        /// </summary>
        private string _lastEventHash = "";

        /// <summary>
        /// Receives warnings for events whose class has no events list.
        /// </summary>
        private Logger _logger = LogManager.GetCurrentClassLogger();

        // конструктор принимает сервис получения ресурсов
        public LogService(IAssetsService assetsService)
        {
            // Starts empty so lookups before any load find no class instead of failing on null.
            _deviceEvents = new XmlDeviceEvents();
            _assetsService = assetsService;
            NamesSource = new Dictionary<string, Func<int, string>>();
            _lastEventParams = null;
            // None means nothing is loaded, so the first real device type always passes the
            // equality check below.
            _currentDeviceType = DeviceType.None;
        }

        // загрузка событий для устройства
        public void LoadEventsListForDevice(DeviceType deviceType)
        {
            // Reloading the same type is skipped, and Reset is skipped with it, so any buffered
            // fragment and the id counter survive.
            if (deviceType == _currentDeviceType)
            {
                return;
            }

            var source = "";
            // The blank device is used only for its type, its Support flags and the name of its
            // events file.
            IDevice device = DeviceFactory.GetBlankDevice(deviceType, false);
            _support = device.Properties.Support;
            // A failed asset read is swallowed and source stays "", which is still passed on to
            // deserialization.
            try
            {
                source = _assetsService.GetResourceTextAssets(device.Properties.EventsFileName);
            } catch (Exception)
            {
                // ignored
            }

            // Deserialization runs before Reset, so a throw here leaves the old buffer and counter
            // untouched.
            LoadEventsFromXml(source, device);
            // Clears any fragment buffered under the previous device's definitions and restarts
            // the id counter.
            Reset();
        }

        // загрузка xml-описания событий для указанного типа устройств
        private void LoadEventsFromXml(string xml, IDevice device)
        {
            // десериализуем xml в структуру XmlDeviceEvents
            _deviceEvents.Deserialize(xml, device);
            // Set only after deserialization returns, so a throw there keeps the old type and the
            // next call with this type tries to load again.
            _currentDeviceType = device.Type;
        }

        // очищение реестра провайдеров имен
        private void ClearNamesSource()
        {
            // Replaces the registry with a new empty one instead of clearing the old dictionary.
            NamesSource = new Dictionary<string, Func<int, string>>();
        }

        // сборка текстовых событий

        // установка нового провайдера имени
        // например передаем NamesSource["Users"] = name => User With Password Has Id
        public void SetNamesSource(string type, Func<int, string> source)
        {
            // A second call with the same type key replaces the earlier provider. Providers
            // survive device loads and Reset.
            NamesSource[type] = source;
        }

        // получаем ресурс по префиксу и коду
        private string GetResource(string prefix, string code)
        {
            // Looks up prefix + code in the resources. On a miss it returns the code in brackets,
            // so prefix "X_" and code "5" give "[5]". An empty code comes back as "".
            var localized = Resource.ResourceManager.GetString(prefix + code);
            if (localized != null)
            {
                return localized;
            }
            // The brackets make an unlocalized code visible in the text instead of dropping it.
            return code != "" ? ("[" + code + "]") : code;
        }

        // формирует уникальный код для события без учета его данных
        // (для тех, которые имеют несколько фрагментов)
        private string GetEventHash(EventNameParams eventParams)
        {
            // Ignores the data, so every fragment with the same class, type and number gets the
            // same key.
            return GetEventHash(eventParams.Class, eventParams.Type, eventParams.Number);
        }

        // формирует уникальный код для события без учета его данных
        // (для тех, которые имеют несколько фрагментов)
        private string GetEventHash(MonitorEventClass eventClass, byte eventType, byte eventNumber)
        {
            // Joins the three values with dots, giving "<class>.6.2" for type 6 and number 2.
            return eventClass + "." + eventType + "." + eventNumber;
        }

        // получаем описание события по параметрам
        private EventDef GetEventDefinition(EventNameParams eventParams)
        {
            // Both stay null unless a lookup below succeeds; the caller treats a null eventType as
            // an unknown event.
            EventType eventType = null;
            EventsList eventsList = null;

            // A null argument yields a pair with both parts null.
            if (eventParams != null)
            {
                // вернем список событий для указанного класса
                if (_deviceEvents.EventClassIndex.ContainsKey(eventParams.Class))
                {
                    // EventClassIndex maps a class to its position in EventsLists.
                    int eventsListIndex = _deviceEvents.EventClassIndex[eventParams.Class];
                    // The returned EventDef holds this list object; GetSingleEventName reads its
                    // prefix, pattern and Enabled flag.
                    eventsList = new EventsList(_deviceEvents.EventsLists[eventsListIndex]);

                    // поиск подходящего события
                    var currentTypeEvents = _deviceEvents.EventsLists[eventsListIndex].EventTypes.FindAll(
                            x => x.Type == eventParams.Type && x.Number <= eventParams.Number
                        );

                    // Entries match by type when their Number is at or below the event number. So
                    // an entry's Number acts as the first number of a range, and the highest match
                    // wins.
                    if (currentTypeEvents.Count > 0)
                    {
                        //если вернулся более одного события, то часто это из-за того, что одно устройство не поддерживает
                        //некоторых событий с определенным кодом, а другое - поддерживает.
                        //поэтому сначала мы ищем множество i, состоящее из событий, которые одновременно
                        //встречаются более одного раза и имеют параметр device.
                        //затем выбираем из нашего массива те элементы, которые удовлетворяют одновременно двум условиям:
                        //у них нет параметра device или относятся к текущему устройству; также они не входят в множество i
                        //это сделано, чтобы если можно было обойтись только одним типом события,
                        //то мы никогда не выведем в лог событие 102 [3,1] "Входы 1 группы: Нет связи" (это событие ВТС)
                        if (currentTypeEvents.Count > 1)
                        {
                            // The device's enum name is compared with each entry's Device value by
                            // Contains.
                            var currentDevice = System.Enum.GetName(typeof(DeviceType), _currentDeviceType);
                            // In groups where several entries share a number, picks those with a
                            // device list that leaves out the current one, and those with no device
                            // when an entry for the current one exists; these are removed only if
                            // something else remains.
                            var filtered =
                                currentTypeEvents.GroupBy(et => et.Number)
                                    .Where(g => g.Count() > 1)
                                    .SelectMany(grp =>
                                        grp.Where(et => et.Device != null
                                            ? !et.Device.Contains(currentDevice)
                                            : grp.Any(o => o.Device != null && o.Device.Contains(currentDevice))));
                            // The Except runs only if at least one entry would remain, so a filter
                            // that would empty the set is ignored.
                            if (filtered.Count() < currentTypeEvents.Count)
                            {
                                currentTypeEvents = currentTypeEvents.Except(filtered).ToList();
                            }
                            // After sorting by Number descending, the closest range start comes
                            // first. With entries 0 and 8 and event number 10, entry 8 is chosen.
                            currentTypeEvents =
                                currentTypeEvents.OrderByDescending(x => x.Number).ToList();
                        }

                        // With a single candidate, no filtering or sorting takes place and it is
                        // used directly.
                        eventType = currentTypeEvents[0];
                    }
                }
            }

            // Always returns an object, even when the class or the type was not found.
            return new EventDef(eventsList, eventType);
        }

        // сброс внутреннего состояния для генерации событий
        public void Reset()
        {
            // Drops any buffered fragment without emitting it; GetEventName(null) emits it before
            // calling here.
            _lastMonitorEvent = null;
            _lastEventParams = null;
            _lastEventDef = null;
            _lastEventHash = "";
            // 1073741823 leaves about a billion ids in each direction, for forward increments and
            // backward decrements.
            _eventNumber = Int32.MaxValue/2;
        }

        // по MonitorEvent формируем события LogEvent
        // если события многочастичные (состоящие из нескольких фрагментов)
        // то они будут вычленены и возвращены в виде массива событий LogEvent
        // направление добавления новых событий явно указывается, т.к. отличается для записи и чтения логов
        public ICollection<LogEvent> GetEventName(MonitorEventBase monitorEvent,
            EventsDirection direction = EventsDirection.Normal)
        {
            // The list stays empty when a null event arrives with nothing buffered.
            ICollection<LogEvent> logEvents = new List<LogEvent>();

            if (monitorEvent != null)
            {
                // Either path may return null instead of a list when the event has no definition.
                logEvents = (direction == EventsDirection.Normal)
                    ? GetEventNameNormal(monitorEvent)
                    : GetEventNameBackwards(monitorEvent);
            }
            else
            {
                // A null event flushes the buffered multipart event. Its Id is left unassigned,
                // unlike events emitted by the two paths.
                if (_lastMonitorEvent != null)
                {
                    // Any exception while building this last text is swallowed, and Reset still
                    // runs.
                    try
                    {
                        var se = GetSingleEventName(_lastEventParams, _lastEventDef, _lastMonitorEvent);
                        logEvents.Add(se);
                    }
                    catch (Exception)
                    {
                    }
                }
                // Ends the sequence: clears the buffer and restarts the id counter, so the next
                // event starts a new run.
                Reset();
            }

            return logEvents;
        }

        // создание события в обычном (прямом) порядке
        // например, при формировании событий для записи в лог
        private ICollection<LogEvent> GetEventNameNormal(MonitorEventBase monitorEvent)
        {
            // May hold up to two events: the flushed buffered one first, then the current one.
            var eventsList = new List<LogEvent>();
            EventDef eventDef = null;
            var multipart = false;
            var eventHash = "";

            //информация об устройстве и событии
            var eventParams = monitorEvent?.GetNameParams();

            if (eventParams != null)
            {
                eventDef = GetEventDefinition(eventParams);
                eventHash = GetEventHash(eventParams);

                if (eventDef != null && eventDef.eventType != null)
                {
                    // A NextFragmentIn of 0 or more names the type of the next fragment, which
                    // marks the event as multipart.
                    multipart = eventDef.eventType.NextFragmentIn >= 0;
                }
                else
                {
                    // Returns null, not an empty list, and leaves any buffered fragment in place.
                    return null;
                }

                var completeCurrentEvent = false;
                var completePackage = false;
                var startNewEvent = false;
                var nullCharFound = false;

                if (multipart)
                {
                    if (_lastMonitorEvent != null)
                    {
                        // The expected key takes the buffered event's class and number with its
                        // NextFragmentIn as type. Type 5 with NextFragmentIn 6 and number 2
                        // expects "<class>.6.2". _lastEventDef does not change after a join, so
                        // every further fragment must also carry type 6.
                        var expectedHash = GetEventHash(_lastEventParams.Class, (byte)_lastEventDef.eventType.NextFragmentIn, _lastEventParams.Number); 
                        if (eventHash == expectedHash)
                        {
                            // Merges the current data into the buffered parameters. The combined
                            // data is then scanned, and a zero byte anywhere completes the event.
                            _lastEventParams.Join(eventParams);
                            // Only the flag is used here; the decoded string is discarded.
                            GetNullTerminatedString(_lastEventParams.Data.VByteArray, ref nullCharFound);
                            if (nullCharFound)
                            {
                                completeCurrentEvent = true;
                            }
                        }
                        else
                        {
                            // A multipart event that does not continue the buffer flushes the
                            // buffer first. It then either completes by itself, if its data holds
                            // a zero byte, or becomes the new buffer.
                            completeCurrentEvent = true;
                            GetNullTerminatedString(eventParams.Data.VByteArray, ref nullCharFound);
                            if (nullCharFound)
                            {
                                completePackage = true;
                            }
                            else
                            {
                                startNewEvent = true;
                            }
                        }
                    }
                    else
                    {
                        // With nothing buffered, a zero byte in the first fragment makes it
                        // complete on its own.
                        GetNullTerminatedString(eventParams.Data.VByteArray, ref nullCharFound);
                        if (nullCharFound)
                        {
                            completePackage = true;
                        }
                        else
                        {
                            startNewEvent = true;
                        }
                    }
                }
                else
                {
                    // A single-part event emits any buffered fragment first, which keeps the
                    // output in arrival order.
                    if (_lastMonitorEvent != null)
                    {
                        completeCurrentEvent = true;
                    }
                    completePackage = true;
                }

                if (completeCurrentEvent)
                {
                    var se = GetSingleEventName(_lastEventParams, _lastEventDef, _lastMonitorEvent);
                    // Post-increment: this event takes the current counter value, and the next one
                    // gets one more.
                    se.Id = _eventNumber++;
                    eventsList.Add(se);
                    // The buffer is cleared right after flushing, so the startNewEvent step below
                    // can refill it within the same call.
                    _lastEventHash = "";
                    _lastMonitorEvent = null;
                    _lastEventParams = null;
                    _lastEventDef = null;
                }

                if (completePackage)
                {
                    // Emits the current event as is. It is not buffered, even when it is
                    // multipart.
                    var se = GetSingleEventName(eventParams, eventDef, monitorEvent);
                    se.Id = _eventNumber++;
                    eventsList.Add(se);
                }

                if (startNewEvent)
                {
                    // The event is buffered without being emitted; it appears on a later call or
                    // when GetEventName(null) flushes it.
                    _lastEventHash = eventHash;
                    _lastMonitorEvent = monitorEvent;
                    _lastEventParams = eventParams;
                    _lastEventDef = eventDef;
                }
            }

            return eventsList;
        }

        // создание события в обратном порядке
        // например, при формировании событий для просмотра в десктоп-приложении
        private ICollection<LogEvent> GetEventNameBackwards(MonitorEventBase monitorEvent)
        {
            // At most one event is added per call, either the flushed buffer or the current
            // single-part event.
            var eventsList = new List<LogEvent>();

            //информация об устройстве и событии
            var eventParams = monitorEvent?.GetNameParams();

            if (eventParams != null)
            {
                EventDef eventDef = null;
                var multipart = false;
                var eventHash = "";

                eventDef = GetEventDefinition(eventParams);
                // This key is stored only when the current fragment starts a new buffer.
                eventHash = GetEventHash(eventParams);

                if (eventDef != null && eventDef.eventType != null)
                {
                    multipart = eventDef.eventType.NextFragmentIn >= 0;
                }
                else
                {
                    // As in the forward path, an unknown definition returns null and keeps the
                    // buffer.
                    return null;
                }

                var completePackage = false;
                var addCurrentEvent = false;
                var startNewEvent = false;
                var nullCharFound = false;

                if (multipart)
                {
                    if (_lastMonitorEvent != null)
                    {
                        // Events arrive newest first here, so the buffered event must be the one
                        // the current fragment points to. The expected key uses the current
                        // fragment's class, number and NextFragmentIn, and is compared with the
                        // buffered event's key.
                        var expectedHash = GetEventHash(eventParams.Class,
                            (byte)eventDef.eventType.NextFragmentIn, eventParams.Number);
                        if (_lastEventHash == expectedHash)
                        {
                            // A zero byte in the older fragment means it ends its own message. The
                            // buffered event is emitted, and the current fragment replaces it.
                            GetNullTerminatedString(eventParams.Data.VByteArray, ref nullCharFound);
                            if (nullCharFound)
                            {
                                completePackage = true;
                                startNewEvent = true;
                            }
                            else
                            {
                                // Reversed joining puts the older fragment's data in front. The
                                // buffered event and its key stay those of the newest fragment.
                                _lastEventParams.Join(eventParams, EventsDirection.Reversed);
                            }
                        }
                        else
                        {
                            // A fragment that does not lead into the buffered one emits the buffer
                            // and starts a new one.
                            completePackage = true;
                            startNewEvent = true;
                        }
                    }
                    else
                    {
                        // With nothing buffered, a multipart fragment is always buffered, even if
                        // it holds a zero byte.
                        startNewEvent = true;
                    }
                }
                else
                {
                    // A single-part event flushes the buffer before being emitted itself. Going
                    // backward, the later multipart event therefore comes first.
                    completePackage = true;
                    addCurrentEvent = true;
                }

                if (completePackage)
                {
                    // The completePackage step runs even with nothing buffered, so the check
                    // guards against emitting from null state.
                    if (_lastMonitorEvent != null)
                    {
                        var se = GetSingleEventName(_lastEventParams, _lastEventDef, _lastMonitorEvent);
                        // Post-decrement, so events read later, which are older, receive smaller
                        // ids.
                        se.Id = _eventNumber--;
                        eventsList.Add(se);
                    }
                    // Cleared whether or not anything was emitted; startNewEvent below may refill
                    // the buffer in the same call.
                    _lastEventHash = "";
                    _lastMonitorEvent = null;
                    _lastEventParams = null;
                    _lastEventDef = null;
                }

                if (addCurrentEvent)
                {
                    var se = GetSingleEventName(eventParams, eventDef, monitorEvent);
                    se.Id = _eventNumber--;
                    eventsList.Add(se);
                }

                if (startNewEvent)
                {
                    // Stores this fragment's own key for the match check when the next, older
                    // fragment arrives.
                    _lastEventHash = eventHash;
                    _lastMonitorEvent = monitorEvent;
                    _lastEventParams = eventParams;
                    _lastEventDef = eventDef;
                }
            }

            return eventsList;
        }

        // внутренняя функция получения текстового описания события прибора
        private LogEvent GetSingleEventName(EventNameParams eventParams, EventDef eventDef,
            MonitorEventBase monitorEvent)
        {
            // Takes the date, class, type, number and data from the parameters. For a joined
            // multipart event these are the merged values.
            DateTime dateTime = eventParams.DateTime;
            MonitorEventClass eventClass = eventParams.Class;
            int eventType = eventParams.Type;
            int eventNumber = eventParams.Number;
            MixedValue data = eventParams.Data;

            // перебираем классы событий и выводим соответствующе описание события
            var eventClassName = eventClass.ToString();
            // The category prefix comes from the Settings loaded with the device's XML.
            var resourceKeyName = _deviceEvents.Settings["ResourceCategoryPrefix"] + eventClassName;
            var localizedCategoryName = Resource.ResourceManager.GetString(resourceKeyName);
            // The localized category name replaces the enum name both in the default prefix and in
            // the fallback text at the end.
            if (!string.IsNullOrEmpty(localizedCategoryName))
            {
                eventClassName = localizedCategoryName;
            }

            // resourceText is the main text. detailsString fills "{1}". detailsResource is a key
            // suffix for a localized detail name. templateRequired decides whether "{1}" gets
            // substituted.
            string resourceText = null;
            string resourceKey = null;
            string detailsString = null;
            string detailsResource = null;
            bool templateRequired = true;
            string textSource = null;
            string textSource2 = null;

            //ресурс для поиска описания/параметров
            string eventsResourcePrefix = "";
            // Appended when the main text has no "{1}" but a detail must be shown.
            string detailPattern = " {1}";

            // Stays "" if no events list is used. An empty prefix later makes detailsString serve
            // as the resource code.
            string eventTypePrefix = "";

            EventType eventTypeObject = eventDef.eventType;
            EventsList eventsListObject = eventDef.eventsList;

            // A disabled list, or a missing type entry, skips all text building. The fallback text
            // then applies, because the list itself is not null.
            if (eventsListObject != null && eventTypeObject != null && eventsListObject.Enabled)
            {
                // With no ResourcePrefix, the prefix is "MonitorEvent" + category name + "_".
                eventsResourcePrefix = eventsListObject.ResourcePrefix ?? ("MonitorEvent" + eventClassName + "_");
                if (eventsListObject.DetailPattern != null)
                {
                    detailPattern = eventsListObject.DetailPattern;
                }

                // The key segment for the type is either its Code or its numeric Type, as set for
                // the list.
                eventTypePrefix = eventsListObject.UseEventTypeCode ? eventTypeObject.Code : eventTypeObject.Type+"";

                // Details and name providers are indexed by the event number plus
                // DetailListOffset: number 3 with offset 1 looks up detail 4.
                var detailNum = eventNumber + eventTypeObject.DetailListOffset;

                // например, список событий Безопасностей
                var detailsListType = eventTypeObject.UseEventDetails ?? "Detail";
                // Details are looked up only for types that list details or cover more than one
                // event number.
                if ((eventTypeObject.EventDetails.Count > 0) || (eventTypeObject.EventCount > 1))
                {
                    var eventDetail = eventTypeObject.EventDetails.Find(x => x.Number == detailNum);

                    if (eventDetail != null)
                    {
                        // A ResKey gives the complete text directly, and no "{1}" substitution
                        // follows.
                        if (!string.IsNullOrEmpty(eventDetail.ResKey))
                        {
                            resourceText = Resource.ResourceManager.GetString(eventDetail.ResKey);
                            templateRequired = false;
                        }
                        else
                        {
                            // The detail Code serves in two keys: the full text key, such as
                            // "3__Detail__<code>", and the detail name key, "_Detail__<code>".
                            detailsString = eventDetail.Code;
                            resourceKey = eventTypePrefix + "__" + detailsListType + "__" + detailsString;
                            detailsResource = "_" + detailsListType + "__" + detailsString;
                        }
                        // Code2 fills "{2}" if the text is built from a template.
                        textSource2 = eventDetail.Code2;
                    }
                    else
                    {
                        // With no matching detail entry, only a detail name key built from the
                        // number is tried.
                        detailsResource = "_" + detailsListType + "__" + detailNum;
                    }
                }

                // если событие обрабатывается таблицей
                if (resourceText == null && detailsString == null)
                {
                    // The offset from StartingIndex is used only for the A1D8 transform; otherwise
                    // the raw event number is used.
                    var x = eventNumber - eventTypeObject.StartingIndex;

                    var dt = eventTypeObject.DetailTransform;

                    // The A1D8 transform is dropped for devices whose Support flags lack
                    // A1D8LineNumbers.
                    if (dt == "A1D8" && (!_support.A1D8LineNumbers))
                    {
                        dt = null;
                    }

                    if (dt == "A1D8")
                    {
                        detailsString = Converters.ToA1A8Standard((short)x);
                    }
                    else
                    {
                        detailsString = eventNumber.ToString();
                    }
                    // Type prefix "3", list "Detail" and event number 7 give the key
                    // "3__Detail__7".
                    resourceKey = eventTypePrefix + "__" + detailsListType + "__" + detailsString;
                }

                if (resourceText == null && resourceKey != null)
                {
                    // If a full text exists for this detail, a template is needed only when that
                    // text contains "{1}".
                    resourceText = Resource.ResourceManager.GetString(eventsResourcePrefix + resourceKey);
                    if (resourceText != null)
                    {
                        templateRequired = resourceText.Contains("{1}");
                    }
                }

                // все случаи специальных (не из таблицы) событий
                // например, смена времени информаторов
                if (detailsResource != null)
                {
                    // When a localized detail name exists, it replaces the raw code or number that
                    // would fill "{1}".
                    var resKey = eventsResourcePrefix + detailsResource;
                    var localizedDetailsName = Resource.ResourceManager.GetString(resKey);

                    // попробуем найти временный ресурс
                    if ((localizedDetailsName == null) && (_support.TamperInput))
                    {
                        // The "__TMP" key is tried only on devices with TamperInput support.
                        localizedDetailsName = Resource.ResourceManager.GetString(resKey + "__TMP");
                    }

                    if (localizedDetailsName != null)
                    {
                        detailsString = localizedDetailsName;
                    }
                }

                // With no detail-specific text, the type-level resource is used. GetResource
                // returns "[code]" on a miss, so the text is never null after this.
                if (resourceText == null)
                {
                    if (eventTypePrefix == "")
                    {
                        // An empty type prefix makes the detail string the resource code, and the
                        // result is used as the whole text with no substitution.
                        eventTypePrefix = detailsString;
                        templateRequired = false;
                    }
                    resourceText = GetResource(eventsResourcePrefix, eventTypePrefix);
                }

                if (resourceText != null)
                {
                    if (templateRequired)
                    // 'Поставлены на охрану (Критичная) 1'
                    {
                        // Substitution applies only to multi-event or detailed types. For other
                        // types, the text is kept exactly as the resource gives it.
                        if (eventTypeObject.EventCount > 1 || eventTypeObject.EventDetails.Count > 0)
                        {
                            // Если задан конкретный список событий и у него есть код провайдера для его "имя" - замена '1' на текствоку расшифровку из провайдера имен
                            // 'Поставлены на охрану (Критичная) Пользователем с id 1 (Имя)'
                            if ((eventTypeObject.NamesSource != null) && NamesSource.ContainsKey(eventTypeObject.NamesSource))
                            {
                                var source = NamesSource[eventTypeObject.NamesSource](detailNum);
                                if (source != null && source != "")
                                {
                                    detailsString = detailsString + "__" + source;
                                }
                            }

                            // Text without "{1}" gets detailPattern, " {1}" by default, appended
                            // so the detail still shows.
                            if (!resourceText.Contains("{1}") && detailsString != "")
                            {
                                resourceText = resourceText + detailPattern;
                            }

                            resourceText = resourceText.Replace("{1}", detailsString);
                            if (textSource2 != null)
                            {
                                resourceText = resourceText.Replace("{2}", textSource2);
                            }
                        }
                    }
                
                    //'Поставлены на охрану (Критичная) Пользователем с id 1 (Имя)'
                    textSource = resourceText;
                    // Extra data is rendered only when the type defines ExtraData and the event
                    // carries data.
                    if (eventTypeObject.ExtraData != null && data != null)
                    {
                        string resTemplate = eventTypeObject.ExtraDataScheme.Pattern;

                        var variables = new Dictionary<int, string>();
                        // Stays true until some scheme entry yields a value. If none does, the
                        // main text is returned unchanged.
                        bool noExtra = true;
                        for (var scheme = 0; scheme < eventTypeObject.ExtraDataScheme.ExtraDataList.Count; scheme++)
                        {
                            string varmark = "#" + scheme;
                            var extra = eventTypeObject.ExtraDataScheme.ExtraDataList[scheme];
                            int valueNum = 0;
                            string valueStr = "";
                            // Inverted meaning: set to false when a value was actually extracted
                            // from the data.
                            bool variableFound = true;
                            switch (extra.Type) {
                                case EventDataType.Double: {
                                    valueNum = data.VInteger;
                                    valueStr = valueNum.ToString();
                                    variableFound = false;
                                    break;
                                }
                                case EventDataType.MixedString: {
                                    valueStr = data.VString;
                                    variableFound = false;
                                    break;
                                }
                                case EventDataType.MixedArray: {
                                    // MixedArray reads one byte at Offset. An offset outside the
                                    // array leaves the flag true, and the entry adds nothing.
                                    int pos = extra.Offset;
                                    if (pos >= 0 && data.VByteArray != null && pos < data.VByteArray.Length) {
                                        valueNum = data.VByteArray[pos];
                                        valueStr = valueNum.ToString();
                                        variableFound = false;
                                    }
                                    break;
                                }
                            }
                            // The raw value string is the default replacement, unless a detail or
                            // a name provider overrides it below.
                            varmark = valueStr;
                            if (!variableFound) {
                                noExtra = false;
                                var details = eventTypeObject.ExtraDataScheme.ExtraDataList[scheme].EventDetails;
                                var searchSingle = true;
                                // With Flags set, the value is a bit mask. Every detail whose
                                // Number shares a bit with it adds its localized code, so value 5
                                // with details 1, 2 and 4 selects details 1 and 4.
                                if (extra.Flags > 0) {
                                    var lst = new List<string>();
                                    for (int ed = 0; ed < details.Count; ed++) {
                                        if ((details[ed].Number & valueNum) > 0) {
                                            searchSingle = false;
                                            lst.Add(GetResource(eventsResourcePrefix + "_" + extra.UseEventDetails + "__", details[ed].Code));
                                        }
                                    }
                                    // Matched names are joined with the entry's Join separator. If
                                    // no detail matched, the value is reset to 0, and the lookup
                                    // falls to the detail numbered 0.
                                    varmark = string.Join(extra.Join, lst.ToArray());
                                    if (searchSingle) {
                                        valueNum = 0;
                                    }
                                }
                                if (searchSingle) {
                                    // Exact lookup by value; a miss keeps varmark as it was.
                                    var singleDetails = details.Find(x => x.Number == valueNum);
                                    if (singleDetails != null) {
                                        varmark = GetResource(eventsResourcePrefix + "_" + extra.UseEventDetails + "__", singleDetails.Code);
                                    }
                                }
                                if (extra.NamesSource != null) {
                                    string localValueString = null;
                                    // User value 0 shows as the admin text, and values 1 to 249
                                    // show as "User <id>". Other values give no name and keep the
                                    // earlier varmark.
                                    if (extra.NamesSource == "Users") {
                                        if (valueNum == 0) {
                                            localValueString = Resource.Admin;
                                        } else if (valueNum < 250) {
                                            // заменяем 2А3 на 2Ч3 если нужно
                                            var dt = eventTypeObject.DetailTransform;

                                            // User ids use the A1D8 form only when the device
                                            // supports A1D8UserIds. The main text is already
                                            // built, so overwriting detailsString here does not
                                            // change it.
                                            if (dt == "A1D8" && (!_support.A1D8UserIds))
                                            {
                                                dt = null;
                                            }

                                            if (dt == "A1D8")
                                            {
                                                detailsString = Converters.ToA1A8Standard((short)valueNum);
                                            }
                                            else
                                            {
                                                detailsString = valueNum.ToString();
                                            }
                                            localValueString = Resource.User + " " + detailsString;
                                        }
                                    } 
                                    else if (extra.NamesSource == "WirelessSQ") 
                                    {
                                        // The value is passed to the wireless template in percent
                                        // form.
                                        localValueString = string.Format(Resource.WirelessEventSQTemplate, valueNum.ValueToPercentString(false));
                                    }
                                    if (!string.IsNullOrEmpty(localValueString)) {
                                        varmark = localValueString;
                                    }
                                }
                                // Only non-empty values are stored, so an entry without a value
                                // leaves its placeholder to be stripped later.
                                if (!string.IsNullOrEmpty(varmark)) {
                                    variables[scheme] = varmark;
                                }
                            }
                        }
                        if (noExtra == false) {
                            // Without a Join setting, each "{i}" in the pattern is replaced by the
                            // value of scheme entry i.
                            if (eventTypeObject.ExtraDataScheme.Join == null) {
                                for (int scheme = 0; scheme < eventTypeObject.ExtraDataScheme.ExtraDataList.Count; scheme++) {
                                    if (variables.ContainsKey(scheme)) {
                                        resTemplate = resTemplate.Replace("{" + scheme + "}", variables[scheme]);
                                    }
                                }
                            } else {
                                // With a Join setting, all values are joined into "{0}", and any
                                // leftover placeholders "{0}" to "{9}" are removed.
                                resTemplate = string.Format(resTemplate, string.Join(eventTypeObject.ExtraDataScheme.Join, variables.Values.ToList()));
                                for (int scheme = 0; scheme < 10; scheme++) {
                                    resTemplate = resTemplate.Replace("{" + scheme + "}", "");
                                }
                            }
                            string resRest = resTemplate;
                            // Placeholders "{0}" to "{8}" for entries that gave no value are
                            // removed.
                            for (int scheme = 0; scheme < 9; scheme++) {
                                resRest = resRest.Replace("{" + scheme + "}", "");
                            }

                            // ExtraDataPattern combines the main text and the extra part; the
                            // default "{0}{1}" simply concatenates them.
                            textSource = string.Format(eventTypeObject.ExtraDataPattern ?? "{0}{1}", textSource, resRest);
                        }
                    }
                }
            }

            // No text was built, because the list is disabled, the type entry is missing, or the
            // list is unknown.
            if (textSource == null)
            {
                if (eventsListObject != null)
                {
                    // A known but disabled or unmatched list gives "<category> [type,number]", for
                    // example "<category> [3,7]".
                    textSource = eventClassName + " [" + eventType + "," + eventNumber + "]";
                }
                else
                {
                    // An unknown class is only logged, and null is returned instead of an event.
                    _logger.Warn("unknown event [class=" + (int)eventClass + ", id=" + eventType + ", num=" + eventNumber +
                                 "]");
                    return null;
                }
            }

            // Display and storage flags, as well as image settings, come from the monitor event;
            // the text comes from the steps above.
            return new LogEvent(dateTime, monitorEvent)
            {
                Text = textSource,
                ShowOnLog = monitorEvent.ShowOnLog,
                SaveToFile = monitorEvent.SaveToFile,
                EventClass = eventClass,
                ImageResourceName = monitorEvent.ImageResourceName,
                ImageColor = monitorEvent.ImageColor
            };
        }

        // перевод строки в массив байт UTF8
        public static byte[] StrToByteArray(string str)
        {
            // Encodes without a byte order mark.
            return new UTF8Encoding().GetBytes(str);
        }

        /// <summary>
        /// Decodes the bytes up to the first zero, or the whole array if there is none, and sets
        /// the flag when a zero was found. The bytes 0x41, 0x42, 0x00, 0x43 give "AB" with the flag
        /// set.
        /// </summary>
        private string GetNullTerminatedString(byte[] input, ref bool nullCharFound)
        {
            nullCharFound = false;
            var i = 0;
            for (; i < input.Length; ++i)
            {
                if (input[i] != 0)
                {
                    continue;
                }

                nullCharFound = true;
                break;
            }

            string result;
            try
            {
                result = Encoding.UTF8.GetString(input, 0, i);
            }
            catch
            {
                // If decoding throws, the same bytes are returned as hex digits without
                // separators.
                result = BitConverter.ToString(input, 0, i).Replace("-", "");
            }

            return result;
        }

        /// <summary>
        /// Checks the number against one of two fixed sets. With toOutput it is 4, 5 and 28 to 31;
        /// otherwise it is 0, 1, 12, 13, 26, 27 and 40 to 47. Any other number returns false.
        /// </summary>
        public static bool EventRelated(byte number, bool toOutput)
        {
            if (toOutput)
            {
                switch (number)
                {
                    case 4:
                        return true;
                    case 5:
                        return true;
                    case 28:
                        return true;
                    case 29:
                        return true;
                    case 30:
                        return true;
                    case 31:
                        return true;
                }
            }
            else
            {
                switch (number)
                {
                    case 0:
                        return true;
                    case 1:
                        return true;
                    case 12:
                        return true;
                    case 13:
                        return true;
                    case 26:
                        return true;
                    case 27:
                        return true;
                    case 40:
                        return true;
                    case 41:
                        return true;
                    case 42:
                        return true;
                    case 43:
                        return true;
                    case 44:
                        return true;
                    case 45:
                        return true;
                    case 46:
                        return true;
                    case 47:
                        return true;
                }
            }

            return false;
        }

        public DeviceType GetDeviceType()
        {
            // Returns None until a device type has been loaded.
            return _currentDeviceType;
        }

        public string GetString(string code)
        {
            // Returns null when the key has no resource.
            return Resource.ResourceManager.GetString(code);
        }

        // к выводу пишем дату и время в UTC
        public static string DatePrefix(DateTime dt)
        {
            // Formats the date, then the time to hundredths of a second, then a tab; the value is
            // used as given, in whatever zone it has.
            return dt.ToString("yyyy-MM-dd HH:mm:ss.ff\t");
        }

        public static string DatePrefix()
        {
            // Uses the current UTC time.
            return DatePrefix(DateTime.UtcNow);
        }
    }
}
