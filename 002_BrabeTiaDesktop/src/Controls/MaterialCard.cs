/*
 * Material Design card with four extra dependency properties: a header string, free header
 * content, and two margins that default to zero. The class adds no behaviour of its own; each
 * property only stores a value for styles, templates and bindings to read.
 */
using System.Windows;

namespace BrabeTia.Desktop.Controls
{
    public class MaterialCard : MaterialDesignThemes.Wpf.Card
    {
        public static readonly DependencyProperty HeaderProperty = DependencyProperty.Register("Header", typeof(string), typeof(MaterialCard), new PropertyMetadata(null));
        public string Header { get => (string)GetValue(HeaderProperty); set => SetValue(HeaderProperty, value); }

        /// <summary>
        /// HeaderContent is typed object, so any content can be set independently of the Header
        /// string.
        /// </summary>
        public static readonly DependencyProperty HeaderContentProperty = DependencyProperty.Register("HeaderContent", typeof(object), typeof(MaterialCard), new PropertyMetadata(null));
        public object HeaderContent { get => GetValue(HeaderContentProperty); set => SetValue(HeaderContentProperty, value); }

        public static readonly DependencyProperty ContentMarginProperty = DependencyProperty.Register("ContentMargin", typeof(Thickness), typeof(MaterialCard), new PropertyMetadata(new Thickness(0)));
        public Thickness ContentMargin { get => (Thickness)GetValue(ContentMarginProperty); set => SetValue(ContentMarginProperty, value); }

        public static readonly DependencyProperty ContentBorderMarginProperty = DependencyProperty.Register("ContentBorderMargin", typeof(Thickness), typeof(MaterialCard), new PropertyMetadata(new Thickness(0)));
        public Thickness ContentBorderMargin { get => (Thickness)GetValue(ContentBorderMarginProperty); set => SetValue(ContentBorderMarginProperty, value); }
    }
}
