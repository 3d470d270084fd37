/*
 * A ContentControl with a bool IsChecked dependency property defaulting to false, plus a
 * constructor that keeps it out of keyboard focus.
 */
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Controls
{
    public class ListItemConnectionControl : ContentControl
    {
        public static readonly DependencyProperty IsCheckedProperty =
        DependencyProperty.Register("IsChecked", typeof(bool), typeof(ListItemConnectionControl), new PropertyMetadata(false));

        /// <summary>
        /// Gets or sets the mark a item as checked
        /// </summary>
        public bool IsChecked
        {
            get => (bool) GetValue(IsCheckedProperty);
            set => SetValue(IsCheckedProperty, value);
        }

        public ListItemConnectionControl()
        {
            // Setting Focusable to false stops the control itself from taking keyboard focus.
            Focusable = false;
        }
    }
}
