/*
 * Converts objects to indented JSON text and back with Newtonsoft.Json. Both directions use
 * TypeNameHandling.Auto, so a "$type" entry is written and read wherever a value's runtime type
 * differs from its declared type. Deserialize accepts only a string, and returns default(T) for
 * any other input and for any parse or type-binding failure.
 */
namespace GaltaLio.Services
{
    using Newtonsoft.Json;
    using Newtonsoft.Json.Serialization;
    using System;
    using System.Reflection;

    public class JsonSerializeService : IJsonSerializeService
    {
        public object Serialize(object deserialized)
        {
            // The result is a string returned as object. The Simple assembly format writes only
            // the assembly's short name, without version, culture or key. That short name is what
            // OwnTypesBinder checks on the way back.
            return JsonConvert.SerializeObject(deserialized
                            , formatting: Formatting.Indented
                            , new JsonSerializerSettings() { TypeNameHandling = TypeNameHandling.Auto, TypeNameAssemblyFormatHandling = TypeNameAssemblyFormatHandling.Simple});
        }

        public T Deserialize<T>(object serialized)
        {
            T res = default;
            if (serialized is string data)
            {
                try
                {
                    // Any exception is swallowed and reported only as default(T). This includes a
                    // rejected "$type" from the binder or a result that cannot be cast to T.
                    res = (T)JsonConvert.DeserializeObject(data, typeof(T), new JsonSerializerSettings() { TypeNameHandling = TypeNameHandling.Auto, SerializationBinder = new OwnTypesBinder()});
                }
                catch (Exception)
                {
                    res = default;
                }

                if (res == null)
                    res = default;
            }

            return res;
        }

        /// <summary>
        /// Type names in the text bind only to the program's own types, the ones Serialize writes;
        /// any other name throws before its assembly is loaded, and Deserialize returns default.
        /// </summary>
        private class OwnTypesBinder : DefaultSerializationBinder
        {
            public override Type BindToType(string assemblyName, string typeName)
            {
                // An assembly name is present only when the text carries "$type". The check is a
                // prefix match on its short name, so a type with no assembly part is refused
                // outright.
                if (assemblyName == null || !new AssemblyName(assemblyName).Name.StartsWith("GaltaLio"))
                    throw new JsonSerializationException("Type not allowed: " + typeName);
                return base.BindToType(assemblyName, typeName);
            }
        }
    }
}
