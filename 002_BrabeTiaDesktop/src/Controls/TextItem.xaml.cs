/*
 * Text input control deriving from TextControlBase that adds four dependency properties:
 * CharacterCasing (default Normal), MaxLength, IsNumericOnly and IsHexOnly (both false by
 * default). Nothing in this class reads them; they only hold values for styles, templates and
 * bindings.
 */
using System.Windows;
using System.Windows.Controls;

namespace BrabeTia.Desktop.Controls
{
    public class TextItem : TextControlBase
    {
        public static readonly DependencyProperty CharacterCasingProperty = DependencyProperty.Register("CharacterCasing", typeof(CharacterCasing), typeof(TextItem), new PropertyMetadata(CharacterCasing.Normal));
        public CharacterCasing CharacterCasing { get => (CharacterCasing)GetValue(CharacterCasingProperty); set => SetValue(CharacterCasingProperty, value); }

        /// <summary>
        /// Registered without metadata, so MaxLength defaults to 0.
        /// </summary>
        public static readonly DependencyProperty MaxLengthProperty = DependencyProperty.Register("MaxLength", typeof(int), typeof(TextItem));
        public int MaxLength { get => (int)GetValue(MaxLengthProperty); set => SetValue(MaxLengthProperty, value); }

        public static readonly DependencyProperty IsNumericOnlyProperty = DependencyProperty.Register("IsNumericOnly", typeof(bool), typeof(TextItem), new PropertyMetadata(false));
        public bool IsNumericOnly { get => (bool)GetValue(IsNumericOnlyProperty); set => SetValue(IsNumericOnlyProperty, value); }

        public static readonly DependencyProperty IsHexOnlyProperty = DependencyProperty.Register("IsHexOnly", typeof(bool), typeof(TextItem), new PropertyMetadata(false));
        public bool IsHexOnly { get => (bool)GetValue(IsHexOnlyProperty); set => SetValue(IsHexOnlyProperty, value); }
    }
}
