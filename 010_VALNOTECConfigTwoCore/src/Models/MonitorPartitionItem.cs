using BrabeTia.MvvmApp.Services;
using GaltaLio.Domain.Partitions;
using GaltaLio.Resources;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.Models
{
    /// <summary>
    /// Models one partition displayed on the monitoring window
    /// </summary>
    public class MonitorPartitionItem : MvxViewModel, IListItem
    {
        private readonly IColorService _colorService;

        private PartitionState _state;
        private System.Drawing.Color _stateColor;
        private int _id;

        /// <summary>
        /// state of the partition
        /// </summary>
        public PartitionState State
        {
            get => _state;
            set
            {
                SetProperty(ref _state, value);
                // Each PartitionState needs a matching "MonitorPartition" colour resource.
                StateColor = _colorService.GetColor($"MonitorPartition{value}");
            }
        }

        /// <summary>
        /// defines a color with which the partition will be displayed
        /// </summary>
        public System.Drawing.Color StateColor
        {
            get => _stateColor;
            set => SetProperty(ref _stateColor, value);
        }

        /// <summary>
        /// a real number of the partition
        /// </summary>
        public int Id
        {
            get => _id;
            set
            {
                SetProperty(ref _id, value);
                // DisplayedNumber depends on Id and has no setter of its own.
                RaisePropertyChanged(() => DisplayedNumber);
            }
        }

        public string IconResourceName => "Home";

        /// <summary>
        /// Id is zero-based; Id 2 is shown as 3.
        /// </summary>
        public int DisplayedNumber => Id + 1;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="colorService">its service for getting colors/resources</param>
        public MonitorPartitionItem(IColorService colorService)
        {
            _colorService = colorService;
            // Starts in the disarmed colour without raising a change notification.
            _stateColor = _colorService.GetColor("MonitorPartitionDisarmed");
        }

        public override string ToString() => $"{Resource.Partition} {DisplayedNumber}";
    }
}
