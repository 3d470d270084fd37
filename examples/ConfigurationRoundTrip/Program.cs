using System;
using System.IO;
using System.Linq;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Device.Transmitters;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Services;

// New configuration -> change a setting -> save -> open, with the services the program's App joins:
//   dotnet run -- [file.cmi] [device type, e.g. CPX230NWB or LX20B]
// New takes the type's blank template from Assets, as NewConfigurationViewModel does; the file is the
// memory image that "Save as... (.cmi)" writes, and it is opened back as "Open..." opens it.
class Program
{
    static void Main(string[] args)
    {
        var path = args.Length > 0 ? args[0] : "example.cmi";
        var type = args.Length > 1 ? (DeviceType)Enum.Parse(typeof(DeviceType), args[1], true) : DeviceType.CPX230NWB;

        var serialize = new BinarySerializeService();
        var memoryMap = new MemoryMapService(serialize, new CryptographyService(), new CrcService());
        var devices = new DeviceService(new WirelessDeviceService(null), memoryMap, serialize, new SmartDeviceService(null));
        var assets = new ResourceAssets();

        // New
        var offered = devices.GetAllSupportedDevices().Single(d => d.Type == type);
        var device = devices.DeserializeDevice(type, assets.GetResourceTextAssets(offered.Properties.BlankFileName));
        Console.WriteLine($"new {device.Type}: installer code '{InstallerCode(memoryMap, device)}'");

        // Change a setting
        if (device is ICpxDevice)
            memoryMap.SetParam(device.Config, new CpxInstallerCode { Value = "4711" });
        else
            memoryMap.SetParam(device.Config, new TransmitterInstallerCode { Value = "4711" });

        // Save
        File.WriteAllBytes(path, memoryMap.Serialize(device.Config, 0));
        Console.WriteLine($"saved {path} ({new FileInfo(path).Length} bytes)");

        // Open
        var opened = devices.CreateNewDevice(memoryMap.Deserialize(File.ReadAllBytes(path), true));
        Console.WriteLine($"opened {opened.Type}: installer code '{InstallerCode(memoryMap, opened)}', " +
            $"{(opened as ICpxDevice)?.Partitions.Count ?? ((ITransmitterDevice)opened).Partitions.Count} partitions, {opened.WiredInputs.Count} wired inputs");
    }

    static string InstallerCode(MemoryMapService memoryMap, IDevice device) => device is ICpxDevice
        ? memoryMap.GetParam<CpxInstallerCode>(device.Config).Value
        : memoryMap.GetParam<TransmitterInstallerCode>(device.Config).Value;

    // The program's embedded assets; files beside the program are not needed here.
    class ResourceAssets : AssetsServiceBase
    {
        public override void SetAssetManager(object assetManager) { }
        public override byte[] GetFileAssets(string assetName) => throw new NotSupportedException();
        public override string GetFileTextAssets(string assetName) => throw new NotSupportedException();
    }
}
