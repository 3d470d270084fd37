/*
 * Groups the parts of a loaded EMI configuration. DeviceType reads from Config and falls back to
 * None when Config is null.
 */
using System;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Users;

namespace GaltaLio.Domain.Emi {
  public class EmiConfig {
    public int Size { get; set; }
    public EmiConfigHeader Header { get; set; }
    public EmiConfigExtraData ExtraData { get; set; }
    public EmiAdditionalData AdditionalData { get; set; }
    public UInt32 Crc32 { get; set; }
    public MemoryMap.Config Config { get; set; }
    public DeviceType DeviceType
    {
      get { return Config?.DeviceType ?? DeviceType.None; }
    }

    /// <summary>
    /// Returns null when ExtraData or its XmlConfiguration is null, or when no version has that
    /// name.
    /// </summary>
    public string GetVersion(string key)
    {
      return ExtraData?.XmlConfiguration?.GetVersion(key);
    }

    public byte[] MemoryMapPlain { get; set; }
  }
}
