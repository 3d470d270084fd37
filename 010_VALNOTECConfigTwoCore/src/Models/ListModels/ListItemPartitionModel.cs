/*
 * Bindable partition marker whose fill uses a resource color when IsSet is true and otherwise
 * falls back to TransparentColor. Every constructor chains to the parameterless one, which
 * resolves IColorService from the MvvmCross IoC container.
 */
using BrabeTia.MvvmApp.Services;
using MvvmCross;
using MvvmCross.ViewModels;
using System.Drawing;

namespace VALNOTEC.Config.Two.Core.Models.ListModels
{
    public class ListItemPartitionModel : MvxNotifyPropertyChanged
    {
        private bool _isSet;

        private readonly IColorService _colorService;
        /// <summary>
        /// Never assigned, so this stays default(Color).
        /// </summary>
        private readonly Color TransparentColor;
        private readonly string _usedColor = "ListItemLineLowerPartitions";

        public bool IsSet { get => _isSet; set => SetProperty(ref _isSet, value); }

        public Color FillColor => IsSet ? _colorService.GetColor(_usedColor) : TransparentColor;

        public Color StrokeColor => _colorService.GetColor(_usedColor);

        public ListItemPartitionModel() => _colorService = Mvx.IoCProvider.Resolve<IColorService>();
        public ListItemPartitionModel(bool isSet) : this() => IsSet = isSet;
        /// <summary>
        /// Overrides the default color key after IsSet has been assigned.
        /// </summary>
        public ListItemPartitionModel(bool isSet, string resourceColor) : this(isSet) => _usedColor = resourceColor;
    }
}
