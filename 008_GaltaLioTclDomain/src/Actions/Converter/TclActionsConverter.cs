/*
 * Deserializes JSON into the concrete TclAction subclass named by the object's Type key:
 * ZWaveActionMultiswitch, ZWaveActionSwitch or ZWaveActionThermostat. It only reads. CanWrite
 * returns false, so Newtonsoft.Json writes actions with its default serialization and never calls
 * WriteJson.
 */
using System;
using GaltaLio.Tcl.Domain.Actions.Converter;
using GaltaLio.Tcl.Domain.Actions.Types;
using GaltaLio.Tcl.Domain.Actions.Types.ZWave;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace GaltaLio.Tcl.Domain.Actions.Converter
{
    public class TclActionsConverter : JsonConverter
    {
        public override bool CanConvert(Type objectType)
        {
            return objectType == typeof(TclAction);
        }

        private static readonly JsonSerializerSettings SpecifiedSubclassConversion = new JsonSerializerSettings()
                                                                                         {
                                                                                             ContractResolver = new TclActionContractResolver()
                                                                                         };

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            // The whole object is buffered so that the Type key can be read before the target type
            // is chosen, wherever that key sits among the properties.
            var jsonObject = JObject.Load(reader);
            // The key lookup is case-sensitive, and its value may be an enum name or a number,
            // e.g. "Thermostat" or 2. Without a Type key the indexer returns null and this call
            // throws.
            switch (jsonObject["Type"].ToObject<TclActionType>())
            {
                case TclActionType.Multiswitch:
                    // Each case reparses the buffered text with this class's own settings, so the
                    // settings of the serializer passed in are not applied to the subclass.
                    return JsonConvert.DeserializeObject<ZWaveActionMultiswitch>(jsonObject.ToString(), SpecifiedSubclassConversion);
                case TclActionType.Switch:
                    return JsonConvert.DeserializeObject<ZWaveActionSwitch>(jsonObject.ToString(), SpecifiedSubclassConversion);
                case TclActionType.Thermostat:
                    return JsonConvert.DeserializeObject<ZWaveActionThermostat>(jsonObject.ToString(), SpecifiedSubclassConversion);
                default:
                    // Every other value, including Sleep, ends here with an exception.
                    throw new Exception("Add ActionType to SmartHomeActionsConverter!!!");
            }
        }

        public override bool CanWrite
        {
            get { return false; }
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            throw new NotSupportedException();
        }
    }
}
