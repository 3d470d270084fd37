/*
 * Bundles the callbacks a connection run can use to report state and to ask for input. The Action
 * members push updates such as progress values, step numbers, device steps and warnings. The Func
 * members return tasks that yield codes, passwords, OSM data or yes/no answers. A member that is
 * never set stays null, so it must be checked before it is invoked.
 */
namespace GaltaLio.Models
{
    using System;
    using System.Threading.Tasks;
    using GaltaLio.Domain.Device;
    using GaltaLio.Utils;

    public class ConnectionFeedbackModel
    {
        public Action ReceivedMessageFromDevice { get; set; }

        public Action<int> ChangeProgressValue { get; set; }

        public Action<bool> IsWritingConfiguration { get; set; }

        public Action<UniversalValue> UpdateStepNumber { get; set; }

        public Action<IDevice> UpdateDeviceSteps { get; set; }

        public Func<uint, DeviceType, Task<string>> GetSnapCode { get; set; }

        public Func<Exception, Task<OsmDataModel>> GetOsmData { get; set; }

        public Func<Task<string>> GetOsmPassword { get; set; }

        public Func<Task<string>> GetFirmwareUpdatePassword { get; set; }

        public Func<string, IDevice, Task<bool>> CheckFirmwareVersion { get; set; }

        public Func<Task<bool>> AskDualSimWriteForSingleSim { get; set; }

        public Action<System.Collections.Generic.ICollection<string>> AddWarnings { get; set; }
    }
}
