/*
 * Observable text paired with a foreground color for display bindings. Each setter goes through
 * SetProperty, so bound views are notified when the text or the color changes.
 */
using MvvmCross.ViewModels;
using System.Drawing;

namespace VALNOTEC.Config.Two.Core.Models
{
    public class MonitorDeviceColoredText : MvxNotifyPropertyChanged
    {
        private string _text;

        private Color _foreground;

        public string Text 
        {
            get => _text;
            set => SetProperty(ref _text, value);
        }

        public Color Foreground
        {
            get => _foreground;
            set => SetProperty(ref _foreground, value);
        }
    }
}
