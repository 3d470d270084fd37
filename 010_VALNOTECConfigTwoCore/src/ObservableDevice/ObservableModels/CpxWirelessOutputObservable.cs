/*
 * Wraps a wireless output as a bindable model on top of the wired-output observable. Displayed
 * numbers start after the wired outputs: OutputNumberOffset is the wired-output count plus one,
 * and it is added to Id in every label. When the device supports wireless sirens with zones,
 * labels also show the one-based wireless device number. The constructor puts the output in the
 * zones group. It then switches it to the plain output group if the device reports wireless sirens
 * without zones.
 */
using System;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
	public class CpxWirelessOutputObservable : CpxWiredOutputObservable, ICpxWirelessOutput
    {
        #region Backing Data

        private WirelessDevice _wirelessDevice;

        #endregion

        #region Properties

        /// <summary>
        /// The wireless device this output belongs to; its Number and icon feed the labels and icon
        /// below.
        /// </summary>
        public WirelessDevice WirelessDevice
        {
            get { return _wirelessDevice; }
            set { SetProperty(ref _wirelessDevice, value); }
        }

        public override string IconResourceName => WirelessDevice.IconResourceName;

        /// <summary>
        /// OutputZone is built from Id, so a change of Id also raises OutputZone for bindings.
        /// </summary>
        public override ushort Id
        {
            get { return base.Id; }
            set
            {
                base.Id = value;
                RaisePropertyChanged(() => OutputZone);
            }
        }

        /// <summary>
        /// Fixed in the constructor as the wired-output count plus one; with 8 wired outputs, Id 0
        /// is shown as 9.
        /// </summary>
        public ushort OutputNumberOffset { get; }

        /// <summary>
        /// With the zone flag off this is the shifted output number; with it on it is the wireless
        /// device Number plus one, so Number 4 shows as 5.
        /// </summary>
        private string OutputNumber
        {
            get
            {
                if (DisplayZoneNumberInName == false)
                    return $"{Id + OutputNumberOffset}";

                return $"{WirelessDevice.Number + 1}";
            }
        }

        public string OutputZone => $"{Resource.Output} {Id + OutputNumberOffset}";

        /// <summary>
        /// Worked example: Id 2, offset 9, zone flag on, device Number 4 and Name "Hall" give "11.
        /// (5) Hall". A null, empty or all-space Name falls back to the wireless device's
        /// ToString().
        /// </summary>
        public override string DisplayNameWithNumber
        {
            get
            {
                var deviceName = string.IsNullOrEmpty(Name?.Trim()) ? _wirelessDevice.ToString() : Name;

                return $"{Id + OutputNumberOffset}. " +
                       (DisplayZoneNumberInName ? $"({WirelessDevice.Number + 1}) " : "") +
                       $"{deviceName}";
            }
        }

        public override string DisplayName
        {
            get
            {
                // The same fallback for a blank Name as in DisplayNameWithNumber.
                var deviceName = string.IsNullOrEmpty(Name?.Trim()) ? _wirelessDevice.ToString() : Name;

                return OutputNumber + ". " + $"{deviceName}";
            }
        }

        private readonly bool DisplayZoneNumberInName;

        #endregion

        public CpxWirelessOutputObservable(IDevice device, WirelessOutput output)
            : base(device, output)
        {
            Id = output.Id;
            WirelessDevice = output.WirelessDevice;
            OutputNumberOffset = (ushort)(device.Counts.WiredOutputs + 1);
            DisplayZoneNumberInName = device.Properties.Support.WirelessSirenWithZones;
            // Default grouping is the zones group; CheckIfDoesntContainZoneNumber may override it,
            // so it must run after these two assignments.
            Group.GroupId = 0;
            Group.GroupTitle = ((GroupType.DevicesWithZones)).EnumDescriptionToString();

            CheckIfDoesntContainZoneNumber(device);
        }

        /// <summary>
        /// Moves the output into group 3 (plain outputs) only when the device reports wireless
        /// sirens without zones; a null device leaves the grouping unchanged.
        /// </summary>
        private void CheckIfDoesntContainZoneNumber(IDevice device)
        {
            if (device == null)
                return;

            if (device.Properties.Support.WirelessSirenWithoutZones == false)
                return;

            Group.GroupId = 3;
            Group.GroupTitle = ((GroupType.Output)).EnumDescriptionToString();
        }

        public override string ToString()
        {
            return DisplayName;
        }

        public override object Clone()
        {
            return OutputFactory.GetWirelessOutput(this);
        }
    }
}
