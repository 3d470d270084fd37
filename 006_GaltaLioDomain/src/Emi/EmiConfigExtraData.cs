/*
 * Holds the extra sections of an EMI configuration: raw user and smart-device bytes, the parsed
 * users, and the XML and JSON configurations with their stored lengths.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Domain.Emi.Json;

namespace GaltaLio.Domain.Emi {
  public class EmiConfigExtraData {
    public readonly byte ZeroValue = 0x00;

    public byte[] UserDataBytes { get; set; }

    public ICollection<User> Users { get; set; }

    public byte[] SmartDevicesDataBytes { get; set; }

    public int XmlConfigurationLength { get; set; }

    public XmlConfiguration XmlConfiguration { get; set; }
    
    public int JsonConfigurationLength { get; set; }

    public JsonConfiguration JsonConfiguration { get; set; }
  }
}
