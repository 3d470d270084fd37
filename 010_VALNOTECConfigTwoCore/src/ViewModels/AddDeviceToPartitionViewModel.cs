/*
 * Lets the user choose which inputs and outputs belong to CallerPartition. Prepare turns each
 * passed device into a checkable item. Each item starts checked from the device's Partitions map
 * at the partition's Id. Prepare also records which item belongs to which device. AddCommand
 * closes with the devices whose items are still checked. CallerPartition must be set before
 * Prepare, because Prepare reads its Id first.
 */
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels.Devices.Keypads;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class AddDeviceToPartitionViewModel : BaseDialogViewModel<IEnumerable<object> ,IEnumerable<object>>
    {
        private IList<ListItemModel> _devicesListGroup;
        /// <summary>
        /// Links each listed device to its item so AddCommand can hand back device objects.
        /// Dictionary.Add throws if the same device is passed twice.
        /// </summary>
        private Dictionary<object,CheckableListItemModel> _checkingDevices; 

        public IList<ListItemModel> DevicesListGroup
        {
            get => _devicesListGroup;
            set => SetProperty(ref _devicesListGroup, value);
        }

        public IPartition CallerPartition { get; set; }

        public override void Prepare(IEnumerable<object> parameter)
        {
            var partitionId = CallerPartition.Id;

            Title = Resource.DevicesList;
            DevicesListGroup = new List<ListItemModel>();
            _checkingDevices = new Dictionary<object, CheckableListItemModel>();

            // Objects that are neither IInput nor IOutput get no item and are never returned.
            foreach (var device in parameter)
            {
                var item = new CheckableListItemModel
                {
                    Text = device.ToString()
                };

                if (device is IInput input)
                {
                    // KP4WObservable keypads are listed but inactive and read-only, so they keep
                    // the checked state loaded here.
                    if (input is KP4WObservable keypad)
                    {
                        item.IsInactive = item.IsReadOnly = true;
                    }

                    // Checked only when the map has the Id and its value is true. A missing key
                    // and a false value both leave the item unchecked.
                    item.Checked = input.Partitions.ContainsKey(partitionId) && input.Partitions[partitionId];
                    _checkingDevices.Add(input, item);
                    DevicesListGroup.Add(item);

                    // Skips the output branch, so an object that is both IInput and IOutput is
                    // listed once, as an input.
                    continue;
                }

                if (device is IOutput output)
                {
                    item.Checked = output.Partitions.ContainsKey(partitionId) && output.Partitions[partitionId];
                    _checkingDevices.Add(output, item);
                    DevicesListGroup.Add(item);
                }
            }
        }

        public async void AddCommand()
        {
            // Deferred LINQ query: Checked is read when the caller enumerates the result, not at
            // this line.
            var selectedValues = _checkingDevices
                .Where(kv => kv.Value.Checked)
                .Select(kv => kv.Key);
            await CloseCommand(selectedValues);
        }
    }
}
