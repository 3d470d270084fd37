/*
 * TextBox that carries an icon kind and an icon brush as dependency properties; IconName lets the
 * icon be set from its enum name as a string.
 */
using MaterialDesignThemes.Wpf;
using System;
using System.Windows;
using System.Windows.Media;

namespace BrabeTia.Desktop.Controls
{
    public class TextWithIcon : System.Windows.Controls.TextBox
    {
        public string IconName
        {
            set
            {
                // Enum.Parse is case-sensitive here and throws on a null or unknown name.
                Icon = (PackIconKind)Enum.Parse(typeof(PackIconKind), value);
            }
        }

        public static readonly DependencyProperty IconProperty = DependencyProperty.Register("Icon", typeof(PackIconKind), typeof(TextWithIcon), new PropertyMetadata(default(PackIconKind)));
        public PackIconKind Icon { get => (PackIconKind)GetValue(IconProperty); set => SetValue(IconProperty, value); }

        public static readonly DependencyProperty IconForegroundProperty = DependencyProperty.Register("IconForeground", typeof(Brush), typeof(TextWithIcon), new PropertyMetadata(null));
        public Brush IconForeground { get => (Brush)GetValue(IconForegroundProperty); set => SetValue(IconForegroundProperty, value); }
    }
}
