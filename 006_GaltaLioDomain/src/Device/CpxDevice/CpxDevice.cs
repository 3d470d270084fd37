using System.Collections.Generic;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.Users;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Configuration;

namespace GaltaLio.Domain.Device.CpxDevice
{
    /// <summary>
    /// Base for control panel models. It holds the editable collections and gives output naming and
    /// wired/wireless output numbering from the model's Counts.
    /// </summary>
    public abstract class CpxDevice : Device, ICpxDevice, IOutputFormattingDevice
    {
        public ICollection<WirelessInput> WirelessInputs { get; set; }
        public ICollection<SmartTag.SmartTag> SmartTags { get; set; }
        public ICollection<RemoteController.RemoteController> RemoteControllers { get; set; }
        public ICollection<WirelessOutput> WirelessOutputs { get; set; }
        public uint? SerialNumber { get; set; }
        public ICollection<SmartDevice> SmartDevices { get; set; }
        public ICollection<User> Users { get; set; }
        public ICollection<CpxPartition> Partitions { get; set; }
        public CpxMonitoringEvents MonitoringEvents { get; set; }
        public SmartHomeConfiguration SmartHomeConfiguration { get; set; }

        /// <summary>
        /// Every collection starts empty and non-null, so callers can add items without null
        /// checks. Subclasses set Supported, Counts and Properties after this runs.
        /// </summary>
        protected CpxDevice()
        {
            Supported = false;

            Users = new List<User>();
            Partitions = new List<CpxPartition>();

            SmartHomeConfiguration = new SmartHomeConfiguration();
            SmartTags = new List<SmartTag.SmartTag>();
            WirelessInputs = new List<WirelessInput>();
            RemoteControllers = new List<RemoteController.RemoteController>();
            WirelessOutputs = new List<WirelessOutput>();
            SmartDevices = new List<SmartDevice>();

            MonitoringEvents = new CpxMonitoringEvents();
        }

        /// <summary>
        /// Implementation of the <see cref="ICpxDevice.FormatOutputName"/> method.
        /// </summary>
        /// <param name="output"><see cref="IOutput"/></param>
        /// <returns><see cref="string"/> The formatted name of the wirelessOutputs.</returns>
        public virtual string FormatOutputName(IOutput output)
        {
            // Ids are zero-based, so Id 0 becomes "OUT1". A null output is treated as Id 0.
            return string.Format(Resource.OutputDefaultNameTemplate, $"OUT{(output?.Id ?? 0) + 1}");
        }

        /// <summary>
        /// Implementation of the <see cref="ICpxDevice.FormatOutputNameShort"/> method.
        /// </summary>
        /// <param name="output"><see cref="IOutput"/></param>
        /// <returns><see cref="string"/> The short formatted name of the wirelessOutputs.</returns>
        public virtual string FormatOutputNameShort(IOutput output)
        {
            // Same numbering as FormatOutputName, without the resource template.
            return $"OUT{(output?.Id ?? 0) + 1}";
        }

        /// <summary>
        /// Converts the wireless output index to the output number.
        /// </summary>
        /// <param name="outputId">The output index.</param>
        /// <returns>Output number starting from 1 or 0 if result is after output count.</returns>
        public int WirelessOutputIdToNumber(int outputId)
        {
            // Out-of-range ids return 0, which is never a valid wireless number.
            if (outputId < 0 || outputId >= Counts.WirelessOutputs)
                return 0;

            // Wireless outputs are numbered after the wired ones. With 4 wired outputs, wireless
            // id 0 becomes number 5.
            return outputId + Counts.WiredOutputs + 1;
        }

        /// <summary>
        /// Converts the output number to wireless output index.
        /// </summary>
        /// <param name="outputNumber">The output number.</param>
        /// <returns>Output index starting from 0, or 0 if outputNumber is not the number of a wireless output.</returns>
        public int WirelessOutputNumberToId(int outputNumber)
        {
            // Wired numbers and numbers past the last wireless output return 0. Since 0 is also a
            // valid id, callers cannot tell a failure from the first output by the result alone.
            if (outputNumber <= Counts.WiredOutputs || outputNumber > Counts.WiredOutputs + Counts.WirelessOutputs)
                return 0;

            // The reverse of the step above. With 4 wired outputs, number 5 becomes wireless id 0.
            return outputNumber - Counts.WiredOutputs - 1;
        }
    }
}
