using System;
using System.IO;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.Transmitters;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.DtaParams;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Factories;
using GaltaLio.Services;
using GaltaLio.Utils;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;

// Each supported device class (the types New configuration offers) gets a template, named by its
// BlankFileName: a memory map holding only its device
// type (every other parameter keeps its class default) is built into a device the way
// DeviceService.CreateNewDevice builds one from a read memory map, and the device's settable data
// is written as JSON with the settings of JsonSerializeService. A transmitter's builder indexes its
// pools by partition, input and output, so its map also holds every pool: those holding one value
// per partition, input or output take the defaults of the project's factories, the others are empty.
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
        foreach (var prototype in DeviceFactory.AllDevices.Where(d => d.Supported))
        {
            var config = new Config();
            config.SetParam(new WordParam(1) { Value = (ushort)prototype.Type });
            if (prototype is ITransmitterDevice transmitter)
            {
                AddTransmitterPools(memoryMap, config, transmitter.Counts);
            }
            IDevice device;
            try { device = deviceService.CreateNewDevice(config, true); }
            catch (Exception e) { Console.WriteLine(prototype.Type + ": " + e.Message + " " + e.StackTrace.Split('\n')[0]); continue; }
            var json = JsonConvert.SerializeObject(device, settings);
            File.WriteAllText(Path.Combine(args[0], prototype.Properties.BlankFileName + ".json"), json);
            Console.WriteLine(prototype.Properties.BlankFileName + " " + prototype.Type);
        }
    }

    static void AddTransmitterPools(MemoryMapService memoryMap, Config config, DeviceCounts counts)
    {
        foreach (int index in Enum.GetValues(typeof(TransmitterDtaParams)))
        {
            config.DtaParams.Add(new DtaParam(index));
        }
        uint[] Each(int count, Func<int, uint> value) => Enumerable.Range(0, count).Select(value).ToArray();
        void Pool<T>(uint[] values) where T : DtaParamInPoolIntData
        {
            var pool = (T)Activator.CreateInstance(typeof(T), 0);
            pool.Values = values.ToList();
            memoryMap.SetDtaParam(config, pool);
        }
        var partitions = Enumerable.Range(0, counts.Partitions).Select(i => PartitionFactory.GetTransmitterPartition((short)i)).ToList();
        Pool<TransmitterPartitionArmingDelayExit>(partitions.Select(p => ((uint)p.TimeForExit).SecondsToTenMiliseconds()).ToArray());
        Pool<TransmitterPartitionArmingDelayEntry>(partitions.Select(p => ((uint)p.TimeForEntry).SecondsToTenMiliseconds()).ToArray());
        Pool<TransmitterPartitionInputs>(Each(counts.Partitions, i => 0));
        // -1: no arming input, as PartitionFactory copies a partition.
        var logic = new TransmitterPartitionsLogicParam(0);
        partitions.ForEach(p => logic.Partitions.Add(new TransmitterPartitionsLogicParam.PartitionModel { ArmingInputNumber = -1 }));
        memoryMap.SetDtaParam(config, logic);
        // With no tamper input the builder reads the inputs from slot 1 on.
        Pool<TransmitterInputsSensitivity>(Each(counts.WiredInputs + 1, i => InputFactory.GetTransmitterWiredInput((short)i).Sensitivity));
        Pool<TransmitterWiredInputInterlockingPeriod>(Each(counts.WiredInputs + 1, i => InputFactory.GetTransmitterWiredInput((short)i).InterlockingDuration));
        Pool<TransmitterWiredInputInterlockingViolations>(Each(counts.WiredInputs + 1, i => InputFactory.GetTransmitterWiredInput((short)i).InterlockingViolations));
        Pool<TransmitterOutputsReactionTime>(Each(counts.WiredOutputs, i => OutputFactory.GetTransmitterWiredOutput((ushort)i).ReactionTime));
        Pool<TransmitterActiveOutputByInputAndNetworkAvailable>(Each(counts.WiredOutputs, i => 0));
        Pool<TransmitterActivationOutputByInputAndNetworkNotAvailable>(Each(counts.WiredOutputs, i => 0));
        // The outputs' control table per event holds no event yet; its header gives the outputs (at most 8: an event's
        // field is read and written in 1 or 2 bytes) and the 2 bits of an AdvancedOutputControlAction.
        var control = new TransmitterOutputsAdvancedControl(0) { NumberOfOutputs = (byte)counts.WiredOutputs, BitsPerOutput = 2 };
        config.DtaParams.Add(new DtaParam(control.Index));
        memoryMap.SetDtaParam(config, control);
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
