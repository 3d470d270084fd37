// Stand-in for MaterialDesignThemes.Wpf.DialogHost and DialogHostEx: a content control that, while
// IsOpen, lays DialogContent over its content on a shaded layer that takes the input. ShowDialog
// opens the host found at or above an element and completes when the host closes.
using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;

namespace MaterialDesignThemes.Wpf
{
    public class DialogHost : ContentControl
    {
        public static readonly DependencyProperty IsOpenProperty = DependencyProperty.Register(nameof(IsOpen), typeof(bool),
            typeof(DialogHost), new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, IsOpenChanged));

        public static readonly DependencyProperty DialogContentProperty = DependencyProperty.Register(nameof(DialogContent),
            typeof(object), typeof(DialogHost), new PropertyMetadata(null));

        private TaskCompletionSource<object> _session;

        public DialogHost()
        {
            var root = new FrameworkElementFactory(typeof(Grid));
            root.AppendChild(new FrameworkElementFactory(typeof(ContentPresenter)));

            var overlay = new FrameworkElementFactory(typeof(Border));
            overlay.SetValue(Border.BackgroundProperty, new SolidColorBrush(Color.FromArgb(0x80, 0, 0, 0)));
            overlay.SetBinding(VisibilityProperty, new Binding(nameof(IsOpen))
                { RelativeSource = RelativeSource.TemplatedParent, Converter = new BooleanToVisibilityConverter() });
            var panel = new FrameworkElementFactory(typeof(Border));
            panel.SetValue(HorizontalAlignmentProperty, HorizontalAlignment.Center);
            panel.SetValue(VerticalAlignmentProperty, VerticalAlignment.Center);
            panel.SetValue(Border.BackgroundProperty, SystemColors.WindowBrush);
            var dialog = new FrameworkElementFactory(typeof(ContentPresenter));
            dialog.SetBinding(ContentPresenter.ContentProperty, new Binding(nameof(DialogContent)) { RelativeSource = RelativeSource.TemplatedParent });
            panel.AppendChild(dialog);
            overlay.AppendChild(panel);
            root.AppendChild(overlay);
            Template = new ControlTemplate(typeof(DialogHost)) { VisualTree = root };
        }

        public bool IsOpen
        {
            get => (bool)GetValue(IsOpenProperty);
            set => SetValue(IsOpenProperty, value);
        }

        /// <summary>The content of the open dialog.</summary>
        public object DialogContent
        {
            get => GetValue(DialogContentProperty);
            set => SetValue(DialogContentProperty, value);
        }

        internal Task<object> Show(object content)
        {
            if (IsOpen)
                throw new InvalidOperationException("The DialogHost is already open.");
            DialogContent = content;
            _session = new TaskCompletionSource<object>();
            var session = _session.Task;
            IsOpen = true;
            return session;
        }

        private static void IsOpenChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var host = (DialogHost)d;
            if ((bool)e.NewValue)
                return;
            host.DialogContent = null;
            var session = host._session;
            host._session = null;
            session?.TrySetResult(null);
        }
    }

    public static class DialogHostEx
    {
        /// <summary>Shows content in the DialogHost that is the element or holds it; the result comes when the dialog closes.</summary>
        public static Task<object> ShowDialog(this DependencyObject childDependencyObject, object content)
        {
            var element = childDependencyObject;
            while (element != null && !(element is DialogHost))
                element = (element is Visual ? VisualTreeHelper.GetParent(element) : null) ?? LogicalTreeHelper.GetParent(element);
            if (element == null)
                throw new InvalidOperationException("No DialogHost holds this element.");
            return ((DialogHost)element).Show(content);
        }
    }
}
