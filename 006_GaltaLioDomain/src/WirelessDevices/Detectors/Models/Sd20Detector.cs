/*
 * Describes the SD-20 wireless smoke detector model: its short and display names, serial number
 * range, 433 radio, icon and the panel types listed as available for it, plus the XML wrapper
 * built from it.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;

namespace GaltaLio.Domain.WirelessDevices.Detectors.Models
{
   [WirelessDevice]
   public class Sd20Detector : Detector
   {
      public override string NameShortcut => "SD-20";

      public override string Name => Resource.SmokeDetector;

      /// <summary>
      /// Together with SerialNumberMax, the range 0x5100000 to 0x51FFFFF covers 1,048,576 serial
      /// numbers.
      /// </summary>
      public override uint SerialNumberMin => 0x510_0000u;

      public override uint SerialNumberMax => 0x51F_FFFFu;

      public override RadioType RadioType => RadioType.Radio433;

      public override string IconResourceName => "SD_20";

      /// <summary>
      /// A new list is built on each read, so a caller can change it without affecting later reads.
      /// </summary>
      public override ICollection<DeviceType> AvailableDevices => new List<DeviceType>
      {
         DeviceType.CPX200NWB,
         DeviceType.CPX220NWB,
         DeviceType.CPX230NWB,
         DeviceType.CPX300W
      };

      public override XmlWirelessDeviceBase GetXmlWirelessDevice() => new XmlSd20Device(this);
   }

   public class XmlSd20Device : XmlWirelessDevice433
   {
      public override string XmlName { get; set; } = "Sd20DeviceInfo";

      public XmlSd20Device()
      {
      }

      public XmlSd20Device(WirelessDevice wirelessDevice) : base(wirelessDevice)
      {
      }
   }
}
