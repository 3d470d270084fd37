/*
 * Sorts the wireless and smart devices carried in an EmiConfig's extra data into typed lists for
 * one device type. The constructor starts every list empty and LoadEmi appends to them, so calling
 * it twice on one instance accumulates devices, while Users is replaced outright. Each converted
 * wireless device is tested against the service's category checks in a fixed order. Devices not
 * meant for the given type, or matching no category, are handed back to the caller instead of
 * being stored.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Users;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Tcl.Domain.Configuration;

namespace GaltaLio.Services
{
    public class ConfigExtraData
    {
        public List<WirelessDevice> Detectors { get; set; }

        public List<WirelessDevice> Sirens { get; set; }

        public List<WirelessDevice> RemoteControllers { get; set; }

        public List<WirelessDevice> SmartTags { get; set; }

        public List<WirelessDevice> Keypads { get; set; }

        public ICollection<User> Users { get; set; }

        public ICollection<SmartDevice> SmartDevices { get; set; }

        public SmartHomeConfiguration SmartHomeConfiguration { get; set; }

        /// <summary>
        /// Starting the collections empty lets LoadEmi add without null checks;
        /// SmartHomeConfiguration stays null.
        /// </summary>
        public ConfigExtraData()
        {
            Detectors = new List<WirelessDevice>();
            Sirens = new List<WirelessDevice>();
            RemoteControllers = new List<WirelessDevice>();
            SmartTags = new List<WirelessDevice>();
            Keypads = new List<WirelessDevice>();
            Users = new List<User>();
            SmartDevices = new List<SmartDevice>();
        }

        public List<WirelessDevice> LoadEmi(DeviceType deviceType, EmiConfig emiConfig, IWirelessDeviceService wirelessDeviceService, ISmartDeviceService smartDeviceService)
        {
            var otherWirelessDevices = new List<WirelessDevice>();
            // Assigned even when ExtraData is null, in which case Users becomes null and the empty
            // list from the constructor is lost.
            Users = emiConfig.ExtraData?.Users;
            var wirelessDevices = emiConfig.ExtraData?.XmlConfiguration?.WirelessDevices;
            if (wirelessDevices != null)
            {
                foreach (var wirelessDevice in wirelessDeviceService.ConvertToWirelessDevices(wirelessDevices))
                {
                    // A device counts as processed only if it lists deviceType among its available
                    // devices; the chain below can still clear this flag.
                    bool wasProcessed = wirelessDevice.AvailableDevices.Contains(deviceType);
                    if (wasProcessed)
                    {
                        // The checks stop at the first match, so a device passing several checks
                        // lands only in the earliest list, e.g. one that is both detector and
                        // keypad goes to Detectors.
                        if (wirelessDeviceService.IsDetector(wirelessDevice))
                        {
                            Detectors.Add(wirelessDevice);
                        }
                        else if (wirelessDeviceService.IsOutput(wirelessDevice))
                        {
                            Sirens.Add(wirelessDevice);
                        }
                        else if (wirelessDeviceService.IsRemoteController(wirelessDevice))
                        {
                            RemoteControllers.Add(wirelessDevice);
                        }
                        else if (wirelessDeviceService.IsSmartTag(wirelessDevice))
                        {
                            SmartTags.Add(wirelessDevice);
                        }
                        else if (wirelessDeviceService.IsKeypad(wirelessDevice))
                        {
                            Keypads.Add(wirelessDevice);
                        }
                        else
                        {
                            // No category matched, so the device falls through to the returned
                            // list.
                            wasProcessed = false;
                        }
                    }

                    if (!wasProcessed)
                    {
                        otherWirelessDevices.Add(wirelessDevice);
                    }
                }
            }

            var smartDevices = emiConfig.ExtraData?.XmlConfiguration?.SmartDevices;
            if (smartDevices != null)
            {
                foreach (var xmlSmartDevice in smartDevices)
                {
                    // Smart devices are not filtered by deviceType; every XML entry is converted
                    // and kept.
                    var smartDevice = smartDeviceService.CreateSmartDeviceFromXml(xmlSmartDevice);
                    SmartDevices.Add(smartDevice);
                }
            }

            // Never null; empty when there were no wireless devices or all of them were placed in
            // a list.
            return otherWirelessDevices;
        }
    }
}
