// Stand-in for MaterialDesignThemes.Wpf.Snackbar and SnackbarMessageQueue: a bar that shows the
// messages of its queue one at a time, each for the queue's message duration. A message equal to
// one shown or waiting is dropped unless it is enqueued as never a duplicate.
using System;
using System.Collections.Generic;
using System.Windows.Documents;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using System.Windows.Threading;

namespace MaterialDesignThemes.Wpf
{
    public class Snackbar : Control
    {
        public static readonly DependencyProperty MessageQueueProperty = DependencyProperty.Register(nameof(MessageQueue),
            typeof(SnackbarMessageQueue), typeof(Snackbar), new PropertyMetadata(null, MessageQueueChanged));

        private static readonly DependencyPropertyKey MessagePropertyKey = DependencyProperty.RegisterReadOnly("Message",
            typeof(object), typeof(Snackbar), new PropertyMetadata(null));

        private static readonly DependencyPropertyKey IsActivePropertyKey = DependencyProperty.RegisterReadOnly("IsActive",
            typeof(bool), typeof(Snackbar), new PropertyMetadata(false));

        public Snackbar()
        {
            var bar = new FrameworkElementFactory(typeof(Border));
            bar.SetValue(Border.BackgroundProperty, new SolidColorBrush(Color.FromRgb(0x32, 0x32, 0x32)));
            bar.SetValue(TextElement.ForegroundProperty, Brushes.White);
            bar.SetValue(Border.PaddingProperty, new Thickness(16, 8, 16, 8));
            bar.SetValue(Border.CornerRadiusProperty, new CornerRadius(2));
            bar.SetBinding(VisibilityProperty, new Binding("IsActive")
                { RelativeSource = RelativeSource.TemplatedParent, Converter = new BooleanToVisibilityConverter() });
            var message = new FrameworkElementFactory(typeof(ContentPresenter));
            message.SetBinding(ContentPresenter.ContentProperty, new Binding("Message") { RelativeSource = RelativeSource.TemplatedParent });
            bar.AppendChild(message);
            Template = new ControlTemplate(typeof(Snackbar)) { VisualTree = bar };
        }

        public SnackbarMessageQueue MessageQueue
        {
            get => (SnackbarMessageQueue)GetValue(MessageQueueProperty);
            set => SetValue(MessageQueueProperty, value);
        }

        internal void Show(object message)
        {
            SetValue(MessagePropertyKey, message);
            SetValue(IsActivePropertyKey, true);
        }

        internal void Hide()
        {
            SetValue(IsActivePropertyKey, false);
            SetValue(MessagePropertyKey, null);
        }

        private static void MessageQueueChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var snackbar = (Snackbar)d;
            // What the old queue was showing goes with it.
            (e.OldValue as SnackbarMessageQueue)?.Detach(snackbar);
            snackbar.Hide();
            (e.NewValue as SnackbarMessageQueue)?.Attach(snackbar);
        }
    }

    public class SnackbarMessageQueue
    {
        private readonly TimeSpan _messageDuration;
        private readonly Dispatcher _dispatcher = Dispatcher.CurrentDispatcher;
        private readonly Queue<object> _pending = new Queue<object>();
        private Snackbar _snackbar;
        private object _shown;
        private DispatcherTimer _timer;

        public SnackbarMessageQueue(TimeSpan messageDuration)
        {
            _messageDuration = messageDuration;
        }

        public void Enqueue(object content)
        {
            Enqueue(content, false);
        }

        public void Enqueue(object content, bool neverConsiderToBeDuplicate)
        {
            if (content == null)
                throw new ArgumentNullException(nameof(content));
            lock (_pending)
            {
                if (!neverConsiderToBeDuplicate && (Equals(_shown, content) || _pending.Contains(content)))
                    return;
                _pending.Enqueue(content);
            }
            _dispatcher.BeginInvoke(new Action(ShowNext));
        }

        internal void Attach(Snackbar snackbar)
        {
            _snackbar = snackbar;
            ShowNext();
        }

        internal void Detach(Snackbar snackbar)
        {
            if (_snackbar != snackbar)
                return;
            _timer?.Stop();
            _timer = null;
            _shown = null;
            _snackbar = null;
        }

        private void ShowNext()
        {
            if (_snackbar == null || _timer != null)
                return;
            lock (_pending)
            {
                if (_pending.Count == 0)
                    return;
                _shown = _pending.Dequeue();
            }
            _snackbar.Show(_shown);
            _timer = new DispatcherTimer(_messageDuration, DispatcherPriority.Normal, (s, e) =>
            {
                ((DispatcherTimer)s).Stop();
                _timer = null;
                _shown = null;
                _snackbar?.Hide();
                ShowNext();
            }, _dispatcher);
        }
    }
}
