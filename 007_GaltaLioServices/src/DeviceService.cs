/*
 * Builds, identifies, copies and synchronizes device models for the configuration layer. The
 * creation paths read the device type from a memory-map parameter of a Config, optionally load
 * extra data from an EMI config, and hand everything to DeviceFactory together with a bundle of
 * the four injected services. Identification compares hardware identifiers against the prototypes
 * in DeviceFactory.AllDevices. Synchronization copies channels and monitoring events from an
 * observable device back into the original device and writes the events into its Config as DTA
 * parameters through the memory map service. Cloning starts from a blank device of the same type
 * and copies the config and the collections element by element.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Device.CpxDevice.Models;
using GaltaLio.Domain.Device.Transmitters.EpxDevices.Models;
using GaltaLio.Domain.Device.Transmitters.PxDevices.Models;
using GaltaLio.Domain.Device.Transmitters.WxDevices.Models;
using GaltaLio.Domain.Emi;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter.DtaParams;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.WirelessDevices.RemoteControllers.Models;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Services.DeviceBuilder;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Tcl.Domain.Scenes;
using GaltaLio.Utils;

namespace GaltaLio.Services
{
  /// <summary>
  /// Keeps no state beyond the four injected services, so each public method works only on the
  /// arguments it receives and on the static DeviceFactory.
  /// </summary>
  public class DeviceService : IDeviceService
  {
    private readonly IWirelessDeviceService _wirelessDeviceService;
    /// <summary>
    /// Reads typed parameters such as the device type and the user code length, reads and writes
    /// DTA parameters during synchronization, and serializes Config objects for cloning.
    /// </summary>
    private readonly IMemoryMapService _memoryMapService;
    /// <summary>
    /// Binary serializer used for the serialize-and-deserialize round trip that copies CPX
    /// monitoring events, and for the bytes that are stored back into the Config.
    /// </summary>
    private readonly IBinarySerializeService _serializeService;
    private readonly ISmartDeviceService _smartDeviceService;

    public DeviceService(
      IWirelessDeviceService wirelessDeviceService,
      IMemoryMapService memoryMapService,
      IBinarySerializeService serializeService,
      ISmartDeviceService smartDeviceService)
    {
      _wirelessDeviceService = wirelessDeviceService;
      _memoryMapService = memoryMapService;
      _serializeService = serializeService;
      _smartDeviceService = smartDeviceService;
    }

    /// <summary>
    /// The device type comes from the EMI config's own Config. The smart home configuration is read
    /// through null-conditional access, so it stays null when the EMI has no extra data or no JSON
    /// configuration. The authorization type is set on the device after the factory has built it.
    /// </summary>
    public IDevice CreateNewDevice(EmiConfig emiConfig, AuthorizationType authorizationType, bool allowUnsupported = false)
    {
      var deviceType = GetDeviceType(emiConfig.Config);
      var extraData = new ConfigExtraData();
      // LoadEmi returns the wireless devices it could not import. That list is ignored here, while
      // the import overload below passes it back to the caller.
      extraData.LoadEmi(deviceType, emiConfig, _wirelessDeviceService, _smartDeviceService);
      extraData.SmartHomeConfiguration = emiConfig.ExtraData?.JsonConfiguration?.SmartHomeConfiguration;
      IDevice device = DeviceFactory.CreateDevice(GetDeviceBuilderBasicInputData(), emiConfig.Config, deviceType, extraData,
        allowUnsupported);
      device.AuthorizationType = authorizationType;
      return device;
    }

    /// <summary>
    /// Unlike the plain EMI overload, the device type is read from the target config, not from the
    /// imported one. The imported EMI supplies the extra data, and its Config is merged into the
    /// caller's config object, which is changed in place, before the device is built.
    /// </summary>
    public IDevice CreateNewDeviceWithImport(Config config, EmiConfig emiConfigToImport,
      AuthorizationType authorizationType, out List<WirelessDevice> unsupportedDevices)
    {
      DeviceType deviceType = GetDeviceType(config);
      var extraData = new ConfigExtraData();
      List<WirelessDevice> notImportedUnsupportedWirelessDevices = extraData.LoadEmi(deviceType, emiConfigToImport, _wirelessDeviceService, _smartDeviceService);

      var inputData = GetDeviceBuilderBasicInputData();

      // The merge runs after GetDeviceType, so the type used for loading the EMI and building the
      // device reflects the config as it was passed in.
      config.Merge(emiConfigToImport.Config, false);
      var device =
        DeviceFactory.CreateDevice(inputData, config, deviceType, extraData);

      unsupportedDevices = notImportedUnsupportedWirelessDevices;
      device.AuthorizationType = authorizationType;
      return device;
    }

    /// <summary>
    /// Builds the device from a bare config with no EMI extra data. For CPX devices it also adds an
    /// administrator user, sized to the device's partition count and to the user code length
    /// parameter read from the same config.
    /// </summary>
    public IDevice CreateNewDevice(Config config, bool allowUnsupported = false)
    {
      var deviceType = GetDeviceType(config);
      var device = DeviceFactory.CreateDevice(GetDeviceBuilderBasicInputData(), config, deviceType,
        allowUnsupported: allowUnsupported);


      if (device is ICpxDevice cpxDevice)
      {
        int cpxUserCodeLength = _memoryMapService.GetParam<CpxUserCodeLength>(config).Value;
        cpxDevice.Users.Add(UserFactory.GetAdministrator(device.Counts.Partitions, cpxUserCodeLength));
      }

      return device;
    }

    /// <summary>
    /// The factory builds the device from the input model. The serial number, firmware, hardware
    /// and authorization type are then copied onto the result from that model.
    /// </summary>
    public IDevice CreateNewDevice(CreateNewDeviceInputData inputModel)
    {
      IDevice device =
        DeviceFactory.CreateDevice(GetDeviceBuilderBasicInputData(), inputModel);

      device.SerialNumber = inputModel.SerialNumber;
      device.Firmware = inputModel.Firmware;
      device.Hardware = inputModel.Hardware;
      device.AuthorizationType = inputModel.AuthorizationType;

      return device;
    }

    public IDevice CreateNewDevice(DeviceType type)
    {
      return DeviceFactory.GetBlankDevice(type, true);
    }

    /// <summary>
    /// Same flow as the single-model overload, except that the collection of DeviceSnapL objects is
    /// also handed to the factory.
    /// </summary>
    public IDevice CreateNewDevice(CreateNewDeviceInputData inputModel, ICollection<DeviceSnapL> devices)
    {
      IDevice device =
        DeviceFactory.CreateDevice(GetDeviceBuilderBasicInputData(), inputModel, devices);

      device.SerialNumber = inputModel.SerialNumber;
      device.Firmware = inputModel.Firmware;
      device.Hardware = inputModel.Hardware;
      device.AuthorizationType = inputModel.AuthorizationType;

      return device;
    }

    /// <summary>
    /// The device type is stored as a memory-map parameter of the config, so a config with a
    /// different type parameter yields a different device class everywhere this is used.
    /// </summary>
    public DeviceType GetDeviceType(Config config)
    {
      return _memoryMapService.GetParam<CpxDeviceType>(config).Type;
    }

    /// <summary>
    /// Returns None if any of the four strings is null. Otherwise the strings are parsed as
    /// hexadecimal and the lookup includes unsupported devices. Errors from the hex conversion are
    /// not caught here, unlike in the string overload of GetDeviceUsingBasicInfo.
    /// </summary>
    public DeviceType GetDeviceTypeUsingBasicInfo(string strProdId, string strProdVer, string strSoftModules, string strFlash)
    {
      if (strProdId == null || strProdVer == null || strSoftModules == null || strFlash == null)
      {
        return DeviceType.None;
      }

      var device = GetDeviceUsingBasicInfo(Converters.HexToUInt(strProdId), Converters.HexToUInt(strProdVer), Converters.HexToUInt(strSoftModules), Converters.HexToUInt(strFlash), true);

      return device?.Type ?? DeviceType.None;
    }

    /// <summary>
    /// This overload searches supported devices only, because alsoUnsupported keeps its default of
    /// false. The flash identifier defaults to 0 when it is omitted.
    /// </summary>
    public DeviceType GetDeviceTypeUsingBasicInfo(uint strProdId, uint strProdVer, uint strSoftModules, uint strFlash = 0)
    {
      var device = GetDeviceUsingBasicInfo(strProdId, strProdVer, strSoftModules, strFlash);

      return device?.Type ?? DeviceType.None;
    }

    /// <summary>
    /// The five display names are compared after lowercasing, so "Active Track 2" matches "active
    /// track 2" and gives ActiveTrack2. Any other text goes to Enum.Parse with case ignored, so
    /// "cpx300w" gives CPX300W. Any exception, such as from a null string or an unknown name,
    /// returns None.
    /// </summary>
    public DeviceType GetDeviceTypeFromString(string device)
    {
      try
      {
        if (device.ToLowerInvariant().Equals("active guard"))
        {
          return DeviceType.ActiveGuard;
        }

        if (device.ToLowerInvariant().Equals("active track"))
        {
          return DeviceType.ActiveTrack;
        }

        if (device.ToLowerInvariant().Equals("active track 2"))
        {
          return DeviceType.ActiveTrack2;
        }

        if (device.ToLowerInvariant().Equals("active track basic+"))
        {
          return DeviceType.ActiveTrackBP;
        }

        if (device.ToLowerInvariant().Equals("gd30.2"))
        {
          return DeviceType.GD30v2;
        }

        return (DeviceType) System.Enum.Parse(typeof(DeviceType), device, true);
      }
      catch
      {
        return DeviceType.None;
      }
    }

    /// <summary>
    /// Wraps the numeric overload. Any exception from parsing the hex strings or from the lookup is
    /// swallowed, and the method returns null.
    /// </summary>
    public IDevice GetDeviceUsingBasicInfo(string strProdId, string strProdVer, string strSoftModules, string strFlash, bool alsoUnsupported = false)
    {
      IDevice device = null;
      try
      {
        device = GetDeviceUsingBasicInfo(Converters.HexToUInt(strProdId), Converters.HexToUInt(strProdVer),
          Converters.HexToUInt(strSoftModules), Converters.HexToUInt(strFlash), alsoUnsupported);
      }
      catch
      {
      }
      return device;
    }

    /// <summary>
    /// Packs the four identifiers into a DeviceHardware query and scans the factory's device
    /// prototypes in order, stopping at the first one whose hardware matches. A device qualifies if
    /// it is supported, or if alsoUnsupported is true. The caller receives a new instance of the
    /// matching prototype's runtime type rather than the prototype itself, and null if nothing
    /// matches.
    /// </summary>
    public IDevice GetDeviceUsingBasicInfo(uint strProdId, uint strProdVer, uint strSoftModules, uint strFlash, bool alsoUnsupported = false)
    {
      IDevice device = null;

      DeviceHardware queryDeviceHardware = new DeviceHardware(
        strProdId,
        strProdVer,
        strSoftModules,
        strFlash);

      


      foreach (IDevice dev in DeviceFactory.AllDevices)
      {
        if ((dev.Supported |alsoUnsupported) && dev.Properties.Hardware.Matches(queryDeviceHardware))
        {
          device = (IDevice)Activator.CreateInstance(dev.GetType());
          break;
        }
      }
      return device;
    }

    /// <summary>
    /// Maps the efifo version to a syslog page size: versions 0 and 1 give 1024, and version 2
    /// gives 4096. Every other value, negatives included, gives 0, so a zero result marks an
    /// unrecognized version.
    /// </summary>
    public uint GetEfifoSyslogPageSize(int efifoVersion)
    {
      uint pageSize = 0;
      switch (efifoVersion)
      {
        case 0:
        case 1:
          pageSize = 1024;
          break;

        case 2:
          pageSize = 4096;
          break;

        default:
          pageSize= 0;
          break;
      }

      return pageSize;
    }

    /// <summary>
    /// Does nothing if either device is null. Channels are replaced first, then the monitoring
    /// events are rebuilt and written into the original device's Config.
    /// </summary>
    public void Synchronize(IDevice originalDevice, IObservableDevice observableDevice)
    {
      if (originalDevice == null || observableDevice == null)
        return;

      SynchronizeMonitoringChannels(originalDevice, observableDevice);
      SynchronizeMonitoringEvents(originalDevice, observableDevice);
    }

    /// <summary>
    /// Starts from a blank device of the same type and fills it with copies. The Config is copied
    /// through a memory-map serialize and deserialize round trip, and each list is rebuilt from
    /// element clones. Because the copies go through "as" casts, a Clone that returns an unexpected
    /// type leaves a null entry in the list.
    /// </summary>
    public IDevice GetDeviceClone(IDevice baseDevice)
    {
      var clone = DeviceFactory.GetBlankDevice(baseDevice.Type, false);
      clone.AuthorizationType = baseDevice.AuthorizationType;
      clone.ChannelTypes = baseDevice.ChannelTypes.Select(e => e.Clone() as IChannel).ToList();
      clone.Config = GetConfigClone(baseDevice.Config);
      clone.Modules = new DeviceModules(baseDevice.Modules);
      clone.SerialNumber = baseDevice.SerialNumber;

      if (clone is ICpxDevice cpxClone && baseDevice is ICpxDevice cpxDevice)
      {
        // This is the only way how to clone CpxMonitoringEvents object which contains List of abstract class
        var bytesToSerialize =
          _serializeService.Serialize(cpxDevice.MonitoringEvents, true, true);
        cpxClone.MonitoringEvents =
          _serializeService.Deserialize<CpxMonitoringEvents>(bytesToSerialize);

        cpxClone.Partitions = cpxDevice.Partitions.Select(e => e.Clone() as CpxPartition).ToList();
        // The controllers are cloned first. Rc30 extra button functions are then derived again
        // from each clone's own button function array.
        cpxClone.RemoteControllers = ReadRemoteControllersWithExtraButtons(cpxDevice.RemoteControllers.Select(e => e.Clone() as RemoteController).ToList());
        cpxClone.SmartDevices = cpxDevice.SmartDevices.Select(e => e.Clone() as SmartDevice).ToList();
        cpxClone.SmartTags = cpxDevice.SmartTags.Select(e => e.Clone() as SmartTag).ToList();
        cpxClone.Users = cpxDevice.Users.Select(e => e.Clone() as User).ToList();
        cpxClone.WirelessInputs = cpxDevice.WirelessInputs.Select(e => e.Clone() as WirelessInput).ToList();
        cpxClone.WirelessOutputs = cpxDevice.WirelessOutputs.Select(e => e.Clone() as WirelessOutput).ToList();

        cpxClone.SmartHomeConfiguration.Scenes = cpxDevice.SmartHomeConfiguration.Scenes.Select(e => e.Clone() as ITclScene).ToList();
        cpxClone.SmartHomeConfiguration.Rules = cpxDevice.SmartHomeConfiguration.Rules.Select(e => e.Clone() as ITclRule).ToList();
        // StringClone gives the clone its own copy of the version string, alongside the rule and
        // scene lists cloned just above.
        cpxClone.SmartHomeConfiguration.Version = cpxDevice.SmartHomeConfiguration.Version.StringClone();
      }
      else if (clone is ITransmitterDevice transmitterClone && baseDevice is ITransmitterDevice transmitterDevice)
      {
        // Transmitter devices copy their partitions, monitoring events and SMS test messages; they
        // have no users, tags or wireless collections.
        transmitterClone.Partitions = transmitterDevice.Partitions.Select(e => e.Clone() as TransmitterPartition).ToList();
        transmitterClone.MonitoringEvents = transmitterDevice.MonitoringEvents.Clone() as TransmitterMonitoringEvents;
        transmitterClone.SmsTestMessages = transmitterDevice.SmsTestMessages.Select(e => e.Clone() as TransmitterEventSmsNotification).ToList();
      }

      // Wired inputs and outputs are copied for every device type, after the type-specific
      // branches have run.
      clone.WiredInputs = baseDevice.WiredInputs.Select(e => e.Clone() as IInput).ToList();
      clone.WiredOutputs = baseDevice.WiredOutputs.Select(e => e.Clone() as IOutput).ToList();


      return clone;
    }

    // Rc30 remote controllers get their last button function as an extra button function
    private ICollection<RemoteController> ReadRemoteControllersWithExtraButtons(List<RemoteController> remoteControllers)
    {
      // Changes the wireless device objects inside the given list and returns that same list. The
      // extra button is the last entry of ButtonFunctions, so an Rc30 controller with an empty
      // array would throw IndexOutOfRangeException.
      foreach (RemoteController remoteController in remoteControllers)
      {
        if (remoteController.WirelessDevice is Rc30RemoteController wirelessDevice)
        {
          UniversalValue extraButtonFunc = remoteController.ButtonFunctions[remoteController.ButtonFunctions.Length - 1];
          wirelessDevice.ExtraButtonsFunctions = new[] { extraButtonFunc };
        }
      }

      return remoteControllers;
    }

    /// <summary>
    /// Adds to a new list the same objects that AllDevices enumerates, and keeps only those whose
    /// Supported flag is true. Unlike GetDeviceUsingBasicInfo, it does not create fresh instances.
    /// </summary>
    public IList<IDevice> GetAllSupportedDevices()
    {
      IList<IDevice> allSupported = new List<IDevice>();

      foreach (IDevice dev in DeviceFactory.AllDevices)
      {
        if (dev.Supported == true)
        {
          allSupported.Add(dev);
        }
      }

      return allSupported;
    }

    /// <summary>
    /// The selected type picks the concrete class that the JSON blank content is deserialized into.
    /// Any type not listed in the switch throws NotSupportedDeviceException.
    /// </summary>
    public IDevice DeserializeDevice(DeviceType selectedDeviceType, string blankContent)
    {
      IJsonSerializeService jsonSerializeService = new JsonSerializeService();

      return selectedDeviceType switch
      {
        DeviceType.CPX300W => jsonSerializeService.Deserialize<Cpx300w>(blankContent),
        DeviceType.CPX200NB => jsonSerializeService.Deserialize<Cpx200nb>(blankContent),
        DeviceType.CPX230NWB => jsonSerializeService.Deserialize<Cpx230nwb>(blankContent),
        DeviceType.EPX400 => jsonSerializeService.Deserialize<Epx400>(blankContent),
        DeviceType.EPX400XC => jsonSerializeService.Deserialize<Epx400xC>(blankContent),
        DeviceType.LX400XC => jsonSerializeService.Deserialize<Lx400xC>(blankContent),
        DeviceType.EPX400A20CU => jsonSerializeService.Deserialize<Epx400a20cu>(blankContent),
        DeviceType.LX20B => jsonSerializeService.Deserialize<Lx20b>(blankContent),
        DeviceType.LX2NB => jsonSerializeService.Deserialize<Lx2nb>(blankContent),
        DeviceType.LX3NB => jsonSerializeService.Deserialize<Lx3NB>(blankContent),
        DeviceType.LX30B => jsonSerializeService.Deserialize<LX30b>(blankContent),
        DeviceType.PX200NB => jsonSerializeService.Deserialize<Px200nb>(blankContent),
        DeviceType.WX2NB => jsonSerializeService.Deserialize<Wx2nb>(blankContent),
        DeviceType.LX2M => jsonSerializeService.Deserialize<Lx2M>(blankContent),
        _ => throw new NotSupportedDeviceException(selectedDeviceType)
      };
    }

    /// <summary>
    /// For CPX devices, the monitoring events are rebuilt from the observable event groups and
    /// serialized to bytes. Those bytes become the config's DTA parameter. For example, a 300-byte
    /// payload is stored with 300 allocated bytes and 300 used bytes.
    /// </summary>
    public void SynchronizeMonitoringEvents(IDevice originalDevice, IObservableDevice observableDevice)
    {
      if (originalDevice is ICpxDevice cpxDevice && observableDevice is ICpxObservableDevice cpxObservableDevice)
      {
        cpxDevice.MonitoringEvents = EventsFactory.GetCpxMonitoringEvents(cpxObservableDevice.MonitoringEventGroups);

        // Save monitoring events changes back to memory map
        byte[] bytesToSerialize =
          _serializeService.Serialize(cpxDevice.MonitoringEvents, true, true);

        // Clearing removes every DTA parameter in the config, not only the events parameter. After
        // this branch, the monitoring events parameter is the config's only DTA entry.
        originalDevice.Config.DtaParams.Clear();

        var monitoringEventsDta = new DtaParam(DtaParamEnum.ParamsOnEvent);
        monitoringEventsDta.SetValue(new DtaParamInPool
        {
          AllocatedBytes = bytesToSerialize.Length,
          UsedBytes = bytesToSerialize.Length,
          Data = bytesToSerialize
        });
        originalDevice.Config.DtaParams.Add(monitoringEventsDta);
      }
      else if (originalDevice is ITransmitterDevice transmitterDevice && observableDevice is ITransmitterObservableDevice observableTransmitterDevice)
      {
        // For transmitters, the existing DTA parameters are read from the config, and the phone
        // number, message and SMS test lists are rewritten in full. Per-event settings are then
        // merged into parallel lists that are addressed by each event's position in the event
        // list.
        Config config = transmitterDevice.Config;
        TransmitterEventList transmitterEventList = _memoryMapService.GetDtaParam<TransmitterEventList>(config, false);

        TransmitterEventMessages transmitterEventMessages =
          _memoryMapService.GetDtaParam<TransmitterEventMessages>(config, false);
        TransmitterEventStatus transmitterEventStatus =
          _memoryMapService.GetDtaParam<TransmitterEventStatus>(config, false);
        TransmitterEventSmsNotificationsDtaParam transmitterEventSmsNotificationsDtaParam =
          _memoryMapService.GetDtaParam<TransmitterEventSmsNotificationsDtaParam>(config, false);
        TransmitterEventMonitoring transmitterEventMonitoring =
          _memoryMapService.GetDtaParam<TransmitterEventMonitoring>(config, false);
        TransmitterEventPhoneNumbers transmitterPhoneNumbers =
          _memoryMapService.GetDtaParam<TransmitterEventPhoneNumbers>(config, false);
        TransmitterSmsTestMessageDtaParam transmitterSmsTestMessageDtaParam =
          _memoryMapService.GetDtaParam<TransmitterSmsTestMessageDtaParam>(config, false);

        TransmitterDescriptionOfEventsDtaParam transmitterDescriptionOfEventsDtaParam =
          null;

        // The description parameter is loaded only when SIA DC-09 is supported. Otherwise it stays
        // null, and every later use checks the same support flag.
        if (transmitterDevice.Properties.Support.SiaIpDc09)
        {
          transmitterDescriptionOfEventsDtaParam =
            _memoryMapService.GetDtaParam<TransmitterDescriptionOfEventsDtaParam>(config, false);
          transmitterDescriptionOfEventsDtaParam.Messages.Clear();
        }

        transmitterDevice.MonitoringEvents = EventsFactory.GetTransmitterMonitoringEvents(observableTransmitterDevice);

        transmitterPhoneNumbers.Messages.Clear();
        foreach (var item in transmitterDevice.MonitoringEvents.PhoneNumbers)
        {
          transmitterPhoneNumbers.Messages.Add(item);
        }

        _memoryMapService.SetDtaParam(config, transmitterPhoneNumbers);

        transmitterEventMessages.Messages.Clear();
        foreach (var item in transmitterDevice.MonitoringEvents.Messages)
        {
          transmitterEventMessages.Messages.Add(item);
        }
        _memoryMapService.SetDtaParam(config, transmitterEventMessages);
        transmitterSmsTestMessageDtaParam.Messages.Clear();
        // The SMS test messages come straight from the observable device, not from the rebuilt
        // MonitoringEvents.
        foreach (var item in observableTransmitterDevice.SmsTestMessages)
        {
          transmitterSmsTestMessageDtaParam.Messages.Add(item);
        }

        _memoryMapService.SetDtaParam(config, transmitterSmsTestMessageDtaParam);

        foreach (TransmitterMonitoringEvent item in transmitterDevice.MonitoringEvents.Events)
        {

          // Events are matched by event type and number. An unmatched event is appended, so its
          // index is the new last position; entries already in the list are never removed here.
          // For example, with three listed events a new one gets index 3, and a monitoring list
          // holding two entries is padded with two defaults to reach a count of four.
          MonitoringEventBase monitoringEventBase = transmitterEventList.Events.FirstOrDefault(ev =>
              ev.EventType == item.EventType && ev.EventNumber == item.Number);
          int index = 0;
          if (monitoringEventBase == null)
          {
            monitoringEventBase = new MonitoringEventBase
            {
              EventNumber = item.Number,
              EventType = item.EventType
            };
            transmitterEventList.Events.Add(monitoringEventBase);
            index = transmitterEventList.Events.Count - 1;
          }
          else
          {
            index = transmitterEventList.Events.IndexOf(monitoringEventBase);
          }


          // Pads with empty monitoring entries until the index exists, like the other parallel
          // lists below.
          while (transmitterEventMonitoring.MonitoringEvents.Count <= index)
          {
            transmitterEventMonitoring.MonitoringEvents.Add(
              new TransmitterEventMonitoring.TransmitterEventMonitoringEvent());
          }

          TransmitterEventMonitoring.TransmitterEventMonitoringEvent eventMonitoring =
            transmitterEventMonitoring.MonitoringEvents.ElementAt(index);

          eventMonitoring.IsCellularNetwork = item.IsCellularNetworkMonitoring;
          eventMonitoring.IsEthernet = item.IsEthernetMonitoring;
          eventMonitoring.IsSms = item.IsSmsMonitoring;
          eventMonitoring.IsSkipInitialState = item.IsSkipInitialStateInMonitoring;

          while (transmitterEventSmsNotificationsDtaParam.Notifications.Count <= index)
          {
            transmitterEventSmsNotificationsDtaParam.Notifications.Add(
              new TransmitterEventSmsNotifications
              {
                Notifications =
                  new List<TransmitterEventSmsNotification>()
              });
          }

          // The event's own notification list object is stored in the DTA parameter, replacing the
          // previous list at that index.
          transmitterEventSmsNotificationsDtaParam.Notifications.ElementAt(index).Notifications = item.SmsNotifications;


          while (transmitterEventStatus.MessageNumbers.Count <= index)
          {
            // Status slots are padded with 0 until the event's index exists, and then overwritten
            // with the event's status message index.
            transmitterEventStatus.MessageNumbers.Add(0);
          }

          transmitterEventStatus.MessageNumbers[index] = item.StatusMessageIndex;

          if (transmitterDevice.Properties.Support.SiaIpDc09)
          {
            while (transmitterDescriptionOfEventsDtaParam.Messages.Count <= index)
            {
              // Overriden events may have just ,n => string.Empty
              transmitterDescriptionOfEventsDtaParam.Messages.Add(string.Empty);
            }

            transmitterDescriptionOfEventsDtaParam.Messages[index] =
              item.SiaDc09DescriptionOnEvent;
          }
        }

        // The parameters are written once, after the loop, so every per-event change reaches the
        // memory map together. The event list is written too, because the loop may have appended
        // events to it.
        _memoryMapService.SetDtaParam(config, transmitterEventMonitoring);
        _memoryMapService.SetDtaParam(config, transmitterEventStatus);
        _memoryMapService.SetDtaParam(config, transmitterEventList);
        _memoryMapService.SetDtaParam(config, transmitterEventSmsNotificationsDtaParam);

        if (transmitterDevice.Properties.Support.SiaIpDc09)
        {
          _memoryMapService.SetDtaParam(config, transmitterDescriptionOfEventsDtaParam);
        }
      }
    }

    /// <summary>
    /// Replaces the channel list with an ObservableCollection of clones, so later edits on the
    /// observable side do not reach the original device through shared channel objects.
    /// </summary>
    private void SynchronizeMonitoringChannels(IDevice originalDevice, IObservableDevice observableDevice)
    {
      originalDevice.ChannelTypes = new ObservableCollection<IChannel>(observableDevice.MonitoringChannels.Select(c =>
        c.Clone() as IChannel));
    }

    /// <summary>
    /// Copies the Config by serializing it with argument 0 and deserializing the bytes with false,
    /// which gives an object graph separate from the source.
    /// </summary>
    private Config GetConfigClone(Config backupConfig)
    {
      byte[] serializedBackupConfig = _memoryMapService.Serialize(backupConfig, 0);
      return _memoryMapService.Deserialize(serializedBackupConfig, false);
    }
    #region Required Extension(Wireless) Modules

    /// <summary>
    /// A cellular network or Ethernet channel requires the cellular/Ethernet module, an SMS channel
    /// requires the GSM modem, and a Cs14 channel requires the CS module. For CPX devices, the
    /// wireless devices of tags, remote controllers, inputs and outputs add the 868 or 916 radio
    /// module. For example, an SMS channel plus one 868 wireless input gives GSM_MODEM and
    /// RADIO_868.
    /// </summary>
    public DeviceModules GetConfigRequiredModules(IDevice device)
    {
      var requiredModules = new DeviceModules();

      if (device.ChannelTypes.Any(c => c.Type == ChannelType.CellularNetwork || c.Type == ChannelType.Ethernet))
      {
        requiredModules.Add(DeviceModule.CellularEthernetModuleId);
      }

      if (device.ChannelTypes.Any(c => c.Type == ChannelType.Sms))
      {
        requiredModules.Add(DeviceModule.GSM_MODEM);
      }

      if (device.ChannelTypes.Any(c => c.Type == ChannelType.Cs14))
      {
        requiredModules.Add(DeviceModule.CsModuleId);
      }

      if (device is ICpxDevice cpxDevice)
      {
        // The concatenation is lazy, so each Any call below enumerates all four collections again.
        var wirelessDevices = cpxDevice.SmartTags.Select(s => s.WirelessDevice) // Tags
          .Concat(cpxDevice.RemoteControllers.Select(r => r.WirelessDevice)) // Remote controllers
          .Concat(cpxDevice.WirelessInputs.Select(wi => wi.WirelessDevice)) // Inputs
          .Concat(cpxDevice.WirelessOutputs.Select(wo => wo.WirelessDevice)); // Outputs

        if (wirelessDevices.Any(d => d.RadioType == RadioType.Radio868))
        {
          requiredModules.Add(DeviceModule.RADIO_868);
        }

        if (wirelessDevices.Any(d => d.RadioType == RadioType.R916))
        {
          requiredModules.Add(DeviceModule.Wireless916ModuleId);
        }
      }

      return requiredModules;
    }
    /// <summary>
    ///  Verifies that the config can be written to specific connected device
    /// </summary>
    /// <param name="configDevice"></param>
    /// <param name="connectedDevice"></param>
    /// <returns></returns>
    public bool CheckConfigRequiredModules(IDevice configDevice, IDevice connectedDevice)
    {
      // If the connected device does not support extension modules, the check passes without
      // computing anything. Otherwise the connected device's modules must contain every module the
      // config requires, so a config that needs RADIO_868 fails on a device that lacks it.
      var deviceModulesOk = true;
      if (connectedDevice.Properties.Support.ExtensionModules)
      {
        var requiredModules = GetConfigRequiredModules(configDevice);
        deviceModulesOk = Functions.ContainsAll(connectedDevice.Modules, requiredModules);
      }

      return deviceModulesOk;
    }
    #endregion

    /// <summary>
    /// Creates a new bundle on each call that carries the four injected services into the device
    /// factory and builders.
    /// </summary>
    private DeviceBuilderBasicInputData GetDeviceBuilderBasicInputData() => new DeviceBuilderBasicInputData
    {
      MemoryMapService = _memoryMapService,
      SerializeService = _serializeService,
      WirelessDeviceService = _wirelessDeviceService,
      SmartDeviceService = _smartDeviceService
    };
  }
}
