/*
 * Wraps, through MvvmCross's native value converter base, a colour converter whose Convert
 * override returns the given System.Drawing colour unchanged.
 */
using System;
using System.Drawing;
using System.Globalization;
using MvvmCross.Platforms.Wpf.Converters;
using MvvmCross.Plugin.Color;

namespace VALNOTEC.Config.Two.Desktop.Converters
{
	public class OwnMvxNativeColorValueConverter : MvxNativeColorValueConverter
	{
		protected override Color Convert(Color value, object parameter, CultureInfo culture)
		{
			return value;
		}
	}

	public class NativeColorValueConverter : MvxNativeValueConverter<OwnMvxNativeColorValueConverter>
	{
	}
}
