using System;
using System.Globalization;
using System.Windows.Controls;
using System.Windows.Data;

namespace BrabeTia.Desktop.Converters
{
    public class IndexConverter : IValueConverter
    {
        /// <summary>
        /// Return ItemsControl index based on its items
        /// </summary>
        /// <param name="value">ListViewItem control</param>
        /// <param name="TargetType"></param>
        /// <param name="parameter"></param>
        /// <param name="culture"></param>
        /// <returns>Index of item into its parent's collection</returns>
        public object Convert(
            object value,
            Type TargetType,
            object parameter,
            CultureInfo culture)
        {
            // Only works for ListViewItem containers inside a ListView; other values throw.
            var item = (ListViewItem)value;

            // value is given as ListViewItem which cannot be used directly as a key for
            // calling the IndexFromContainer method, so we use that method's class to get
            // the parent ListView control and use that with the value to find our index
            return
                (ItemsControl.ItemsControlFromItemContainer(item)
                    as ListView).ItemContainerGenerator.IndexFromContainer(item).ToString();
        }

        public object ConvertBack(
            object value,
            Type targetType,
            object parameter,
            CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
