/*
 * Holds the state that every device model shares, plus two static lookups: one maps a device type
 * to its family, and the other maps a family to a default service code. The constructor fills in
 * empty inputs, outputs, channels, properties, modules and a memory-map config. Subclass
 * constructors run after it and replace what they need, as the AT devices do with Properties.
 * Chaining the two lookups gives a type's default code: LX20 maps to LX, then to the transmitter
 * code.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Outputs;
using GaltaLio.Utils;

namespace GaltaLio.Domain.Device {
  public abstract class Device : IDevice {
    /// <summary>Indexes of the constant parameters every memory map holds (Config.DeviceType reads the type word).</summary>
    public static class ConstIndex { public const int Type = 1; }
    public abstract DeviceType Type { get; }
    public ICollection<IInput> WiredInputs { get; set; }
    public ICollection<IOutput> WiredOutputs { get; set; }
    public DeviceProperties Properties { get; set; }
    public uint? SerialNumber { get; set; }
    public uint? Hardware { get; set; }
    public uint? Firmware { get; set; }
    public DeviceModules Modules { get; set; }
    /// <summary>
    /// The base constructor never sets Counts, so it stays null until a subclass assigns it through
    /// this protected setter.
    /// </summary>
    public DeviceCounts Counts { get; protected set; }
    public bool Supported { get; set; }
    public AuthorizationType AuthorizationType { get; set; }
    public MemoryMap.Config Config { get; set; }
    public ICollection<IChannel> ChannelTypes { get; set; } 

    /// <summary>
    /// Collections start empty rather than null, so callers can add to them right away.
    /// </summary>
    public Device() {
      Config = new MemoryMap.Config();
      WiredInputs = new List<IInput>();
      WiredOutputs = new List<IOutput>();
      ChannelTypes = new List<IChannel>();
      Properties = new DeviceProperties();
      Modules = new DeviceModules();
    }
    
    /// <summary>
    /// Any type not listed, None included, falls to the default and gives FamilyType.None. A new
    /// DeviceType needs a case here to join a family.
    /// </summary>
    public static FamilyType DeviceTypeToFamilyType(DeviceType type)
    {
      switch (type)
      {
        case DeviceType.GD30:
        case DeviceType.GD30v2:
          return FamilyType.GD;
        case DeviceType.PX100N:
        case DeviceType.PX100D:
        case DeviceType.PX200N:
        case DeviceType.PX200NB:
          return FamilyType.PX;
        case DeviceType.ActiveGuard:
        case DeviceType.ActiveTrack:
        case DeviceType.ActiveTrack2:
        case DeviceType.ActiveTrackBP:
          return FamilyType.AG;
        case DeviceType.CPX200N:
        case DeviceType.CPX200NW:
        case DeviceType.CPX200NWB:
        case DeviceType.CPX200NB:
        case DeviceType.CPX220NWB:
        case DeviceType.CPX230NWB:
        case DeviceType.CPX300W:
          return FamilyType.CP;
        case DeviceType.LX10:
        case DeviceType.LX20:
        case DeviceType.EX20:
        case DeviceType.LX20G:
        case DeviceType.LX20GL:
        case DeviceType.EX10:
        case DeviceType.LX20S:
        case DeviceType.LX2N:
        case DeviceType.FPX:
        case DeviceType.RPX:
        case DeviceType.LX2NB:
        case DeviceType.LX1NB:
        case DeviceType.EPX400:
        case DeviceType.LX20B:
        case DeviceType.WX2NB:
        case DeviceType.TPTv2:
        case DeviceType.EPX400XC:
        case DeviceType.EPX400A20CU:
        case DeviceType.LX30B:
        case DeviceType.LX3NB:
        case DeviceType.LX400XC:
        case DeviceType.LX2M:
          return FamilyType.LX;
        default:
          return FamilyType.None;
      }
    }

    /// <summary>
    /// PX and LX share the transmitter code. AG, GD and every other family, None included, get
    /// null, so callers must handle a missing code.
    /// </summary>
    public static string DefaultServiceCodeForFamily(FamilyType family)
    {
      switch (family)
      {
        case FamilyType.CP:
          return Constants.DefaultControlPanelServiceCode;
        case FamilyType.LX:
          return Constants.DefaultTransmitterServiceCode;
        case FamilyType.PX:
          return Constants.DefaultTransmitterServiceCode;
        case FamilyType.AG:
        case FamilyType.GD:
        default:
          return null;
      }
    }
  }
}
