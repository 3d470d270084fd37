/*
 * Base for every concrete wireless device model. Subclasses supply names, serial range, radio
 * band, device type and listed panel types. This class builds display strings from the serial
 * number, treats devices with the same serial number as equal, and produces copies.
 */
using System;
using System.Collections.Generic;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi.Xml;
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace GaltaLio.Domain.WirelessDevices
{
    public abstract class WirelessDevice : WirelessDeviceBase, ICloneable
    {

        #region[public property]

        public virtual string IconResourceName { get { return "NoneImage"; } }
        public abstract string NameShortcut { get; }
        public abstract string Name { get; }
        public abstract uint SerialNumberMin { get; }
        public abstract uint SerialNumberMax { get; }

        public override string ToString()
        {
            return NameShortcut + ": " + Name;
        }
        public string TypeAndSerialNumber => NameShortcut + " " + SerialNumberReadable;

        public abstract WirelessDeviceType Type { get; }
        public string SerialNumberReadable => Functions.WirelessDeviceSerialNumberToString(SerialNumber, false);
        public string SerialNumberReadableHex => Functions.WirelessDeviceSerialNumberToString(SerialNumber, true);
        
        /// <summary>
        /// Equality rests on SerialNumber alone; Number, model and counters are not compared.
        /// </summary>
        public override bool Equals(object obj)
        {
            var device = obj as WirelessDevice;
            if (device == null) return false;
            return this.SerialNumber == device.SerialNumber;
        }

        public abstract RadioType RadioType { get; }

        #endregion
        public abstract ICollection<DeviceType> AvailableDevices { get; }

        #region[public function]

        public object Clone()
        {
            // Activator needs a public parameterless constructor on the concrete model class.
            WirelessDevice newWirelessDevice = Activator.CreateInstance(GetType()) as WirelessDevice;
            // A fresh counter is created so that the copy's Sync and Resync do not follow later
            // changes to the original's counter.
            newWirelessDevice.KeeloqCounter = new KeeloqCounter() { Sync = KeeloqCounter.Sync, Resync = KeeloqCounter.Resync };
            newWirelessDevice.Number = this.Number;
            newWirelessDevice.SerialNumber = this.SerialNumber;
            // Runs last, after the common fields are set, so that models such as RC-30 and
            // BM8000PLB-C3W can copy their own extra fields from the original.
            if (newWirelessDevice is IExtendedCloneable e) e.ExtendedClone(this);
            return newWirelessDevice;
        }
        #endregion
    }
}
