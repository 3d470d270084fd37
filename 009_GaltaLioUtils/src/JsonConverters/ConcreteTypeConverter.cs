using System;
using Newtonsoft.Json;

namespace GaltaLio.Utils.JsonConverters
{
    /// <summary>
    /// Reads a value declared as TInterface into a new TConcrete. Writing is left to the default
    /// serializer.
    /// </summary>
    public class ConcreteTypeConverter<TInterface, TConcrete> : JsonConverter where TConcrete : TInterface, new()
    {
        public override bool CanWrite => false;

        public override bool CanConvert(Type objectType) => typeof(TInterface).IsAssignableFrom(objectType);

        public override object ReadJson(JsonReader reader, Type objectType, object existingValue, JsonSerializer serializer)
        {
            if (reader.TokenType == JsonToken.Null)
            {
                return null;
            }
            // Populate fills the new object without coming back to this converter.
            var value = new TConcrete();
            serializer.Populate(reader, value);
            return value;
        }

        public override void WriteJson(JsonWriter writer, object value, JsonSerializer serializer)
        {
            throw new NotSupportedException();
        }
    }
}
