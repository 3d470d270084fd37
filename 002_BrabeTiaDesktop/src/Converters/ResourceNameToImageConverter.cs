/*
 * Returns the Assets resource whose name is the bound string, as a byte array. Null or non-string
 * input yields null, and ConvertBack is not supported.
 */
using System;
using System.Globalization;
using System.Windows.Data;
using GaltaLio.Resources;

namespace BrabeTia.Desktop.Converters
{
    /// <summary>
    /// Converts a ResourceName (i.e. image@un1.png) to an embedded resource image.
    /// </summary>
    public class ResourceNameToImageConverter : IValueConverter
    {
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            var resourceName = value as string;

            if (resourceName == null)
            {
                return null;
            }

            // Uses CurrentCulture rather than the culture argument. A missing resource gives null,
            // which the cast passes through.
            return (byte[])Assets.ResourceManager.GetObject(resourceName, CultureInfo.CurrentCulture);
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
