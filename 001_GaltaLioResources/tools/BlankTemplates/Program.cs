using System;
using System.IO;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Factories;
using GaltaLio.Services;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;

// Each device class with a BlankFileName gets a template: a memory map holding only its device
// type (every other parameter keeps its class default) is built into a device the way
// DeviceService.CreateNewDevice builds one from a read memory map, and the device's settable data
// is written as JSON with the settings of JsonSerializeService.
class Program
{
    static void Main(string[] args)
    {
        var serialize = new BinarySerializeService();
        var memoryMap = new MemoryMapService(serialize, new CryptographyService(), new CrcService());
        var deviceService = new DeviceService(new WirelessDeviceService(new DataContext()), memoryMap, serialize,
            new SmartDeviceService(new ParserService()));
        var settings = new JsonSerializerSettings
        {
            Formatting = Formatting.Indented,
            TypeNameHandling = TypeNameHandling.Auto,
            TypeNameAssemblyFormatHandling = TypeNameAssemblyFormatHandling.Simple,
            ContractResolver = new DataOnlyResolver(),
        };
        foreach (var prototype in DeviceFactory.AllDevices.Where(d => !string.IsNullOrEmpty(d.Properties.BlankFileName)))
        {
            var config = new Config();
            config.SetParam(new WordParam(1) { Value = (ushort)prototype.Type });
            IDevice device;
            try { device = deviceService.CreateNewDevice(config, true); }
            catch (Exception e) { Console.WriteLine(prototype.Type + ": " + e.Message + " " + e.StackTrace.Split('\n')[0]); continue; }
            var json = JsonConvert.SerializeObject(device, settings);
            File.WriteAllText(Path.Combine(args[0], prototype.Properties.BlankFileName + ".json"), json);
            Console.WriteLine(prototype.Properties.BlankFileName + " " + prototype.Type);
        }
    }

    // Leaves out what the device constructor sets and JSON cannot carry: the properties (they hold
    // delegates) and members without a public setter; a parameter with a typed Value is written
    // through it alone (an untyped ObjectValue would come back as a long).
    class DataOnlyResolver : DefaultContractResolver
    {
        protected override System.Collections.Generic.IList<JsonProperty> CreateProperties(Type type, MemberSerialization memberSerialization)
        {
            var properties = base.CreateProperties(type, memberSerialization);
            if (properties.Any(p => p.PropertyName == "Value" && p.Writable))
            {
                foreach (var p in properties.Where(p => p.PropertyName == "ObjectValue"))
                {
                    p.ShouldSerialize = _ => false;
                }
            }
            return properties;
        }

        protected override JsonProperty CreateProperty(System.Reflection.MemberInfo member, MemberSerialization memberSerialization)
        {
            var property = base.CreateProperty(member, memberSerialization);
            if (!property.Writable || property.PropertyType == typeof(DeviceProperties))
            {
                property.ShouldSerialize = _ => false;
            }
            return property;
        }
    }
}
