/*
 * Bindable named colour that keeps a SolidColorBrush and its Color in step. Setting either one
 * raises change notifications for both and fires ColorChanged.
 */
using System;
using System.Windows.Media;
using MvvmCross.ViewModels;

namespace BrabeTia.Desktop.Models
{
    public class ThemeBrush
        : MvxNotifyPropertyChanged
    {
        private SolidColorBrush _brush;
        private Color _color;

        public string Name { get; set; }

        public event EventHandler ColorChanged;

        public SolidColorBrush Brush
        {
            get => _brush;
            set
            {
                // The colour is stored before the notifications, so listeners reading Color see
                // the new value.
                _color = value.Color;
                RaisePropertyChanged(() => Color);
                SetProperty(ref _brush, value);
                // ColorChanged fires on every Brush assignment, including assignments made through
                // the Color setter.
                ColorChanged?.Invoke(this, null);
            }
        }

        public Color Color
        {
            get => _color;
            set
            {
                // Routing through Brush already stores the colour, raises both notifications and
                // fires ColorChanged.
                Brush = new SolidColorBrush(value);
                RaisePropertyChanged(() => Brush);
                SetProperty(ref _color, value);
            }
        }
    }
}
