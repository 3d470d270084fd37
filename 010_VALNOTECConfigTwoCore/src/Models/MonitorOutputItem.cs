using BrabeTia.MvvmApp.Services;
using GaltaLio.Domain.Outputs;
using GaltaLio.Resources;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.Models
{
    /// <summary>
    /// Models one output displayed on the monitoring window
    /// </summary>
    public class MonitorOutputItem : MvxViewModel, IListItem
    {
        private readonly IColorService _colorService;

        private OutputState _state;
        private System.Drawing.Color _stateColor;
        private int _id;

        /// <summary>
        /// state of the output
        /// </summary>
        public OutputState State
        {
            get => _state;
            set
            {
                SetProperty(ref _state, value);
                // The colour key is built from the enum name, so each OutputState needs a
                // "MonitorOutput" resource.
                StateColor = _colorService.GetColor($"MonitorOutput{value}");
            }
        }

        /// <summary>
        /// defines a color with which the output will be displayed
        /// </summary>
        public System.Drawing.Color StateColor
        {
            get => _stateColor;
            set => SetProperty(ref _stateColor, value);
        }

        /// <summary>
        /// a real number of the output
        /// </summary>
        public int Id
        {
            get => _id;
            set
            {
                SetProperty(ref _id, value);
                // DisplayedNumber is derived from Id, so its binding must be told when Id changes.
                RaisePropertyChanged(() => DisplayedNumber);
            }
        }

        public string IconResourceName => "Out";

        /// <summary>
        /// Id is zero-based; Id 0 is shown as 1.
        /// </summary>
        public int DisplayedNumber => Id + 1;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="colorService">its service for getting colors/resources</param>
        public MonitorOutputItem(IColorService colorService)
        {
            _colorService = colorService;
            // Set on the field directly so the item starts with the off colour without raising a
            // change.
            _stateColor = _colorService.GetColor("MonitorOutputOff");
        }

        public override string ToString() => $"{Resource.Output} {Resource.Out}{DisplayedNumber}";
    }
}
