/*
 * Reads event JSON polymorphically: it loads the object, picks a concrete event class from the
 * Source field, and for ZW events also from Name, then deserializes the same JSON again as that
 * class. Nested reads use settings with EventContractResolver, so concrete classes get default
 * contracts. Writing is turned off, and an unrecognized Source or Name throws.
 */
using System;
using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Tcl.Domain.Events.Types.Zw;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace GaltaLio.Tcl.Domain.Events.JsonConverters
{
    public class SmartHomeEventConverter : JsonConverter
    {
        /// <summary>
        /// A single static settings object is shared by every nested read; its resolver keeps
        /// concrete event classes from picking up a type-level converter.
        /// </summary>
        private static readonly JsonSerializerSettings SpecifiedSubclassConversion = new JsonSerializerSettings
        {
            ContractResolver = new EventContractResolver()
        };

        /// <summary>
        /// Only the exact TclEvent type matches, so properties typed as a concrete event class skip
        /// this converter.
        /// </summary>
        public override bool CanConvert(Type objectType) => objectType == typeof(TclEvent);

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue,
            JsonSerializer serializer)
        {
            var jObject = JObject.Load(reader);
            // Source must be present and must equal one of the uppercase strings below exactly,
            // because the switch compares case-sensitively.
            var deviceType = jObject["Source"].ToObject<string>();
            switch (deviceType)
            {
                case "CPX":
                    // The loaded object is turned back into text and parsed again under the
                    // alternate settings; the outer serializer's settings do not reach this read.
                    return JsonConvert.DeserializeObject<CpxEvent>(jObject.ToString(), SpecifiedSubclassConversion);
                case "ZONE":
                    return JsonConvert.DeserializeObject<ZoneEvent>(jObject.ToString(), SpecifiedSubclassConversion);
                case "TIME":
                    return JsonConvert.DeserializeObject<TimeEvent>(jObject.ToString(), SpecifiedSubclassConversion);
                case "ZW":
                    // All ZW events share one Source, so Name picks the class: Name TEMPERATURE
                    // yields a TemperatureEvent.
                    switch (jObject["Name"].ToObject<string>())
                    {
                        case "BATTERY_LEVEL":
                            return JsonConvert.DeserializeObject<BatteryLevelEvent>(jObject.ToString(),
                                SpecifiedSubclassConversion);
                        case "THERMOSTAT_MODE":
                            return JsonConvert.DeserializeObject<ThermostatModeEvent>(jObject.ToString(),
                                SpecifiedSubclassConversion);
                        case "TEMPERATURE":
                            return JsonConvert.DeserializeObject<TemperatureEvent>(jObject.ToString(),
                                SpecifiedSubclassConversion);
                        case "SWITCH":
                            return JsonConvert.DeserializeObject<SwitchEvent>(jObject.ToString(),
                                SpecifiedSubclassConversion);
                        case "SETPOINT":
                            return JsonConvert.DeserializeObject<SetpointEvent>(jObject.ToString(),
                                SpecifiedSubclassConversion);
                        case "POWER_LEVEL":
                            return JsonConvert.DeserializeObject<PowerLevelEvent>(jObject.ToString(),
                                SpecifiedSubclassConversion);
                        case "MULTISWITCH":
                            return JsonConvert.DeserializeObject<MultiswitchEvent>(jObject.ToString(),
                                SpecifiedSubclassConversion);
                        default:
                            throw new Exception("Add Event to SmartHomeEventConverter!!!");
                    }
                case "SCENE":
                    return JsonConvert.DeserializeObject<SceneEvent>(jObject.ToString(), SpecifiedSubclassConversion);
                default:
                    throw new Exception("Add Event to SmartHomeEventConverter!!!");
            }
        }

        /// <summary>
        /// With CanWrite false, the serializer writes events itself and does not call WriteJson.
        /// </summary>
        public override bool CanWrite => false;

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            throw new NotImplementedException();
        }
    }
}
