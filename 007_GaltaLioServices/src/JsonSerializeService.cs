namespace GaltaLio.Services
{
    using Newtonsoft.Json;
    using System;

    public class JsonSerializeService : IJsonSerializeService
    {
        public object Serialize(object deserialized)
        {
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
                    res = (T)JsonConvert.DeserializeObject(data, typeof(T), new JsonSerializerSettings() { TypeNameHandling = TypeNameHandling.Auto});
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
    }
}
