// Stand-in for OxyPlot.Wpf.PlotView: a control that shows an OxyPlot PlotModel. It attaches itself
// to the model (so the model's InvalidatePlot redraws it), lets the model lay out and render into a
// WPF DrawingContext, and passes the mouse to the OxyPlot controller (tracker, pan, zoom).
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

namespace OxyPlot.Wpf
{
    public class PlotView : Control, IPlotView
    {
        public static readonly DependencyProperty ModelProperty = DependencyProperty.Register(nameof(Model), typeof(PlotModel),
            typeof(PlotView), new PropertyMetadata(null, ModelChanged));

        private bool _updateData = true;
        private IController _controller;
        private OxyRect? _zoomRectangle;

        public PlotView()
        {
            Focusable = true;
            ClipToBounds = true;
        }

        static PlotView()
        {
            // Hit testing needs something drawn everywhere.
            BackgroundProperty.OverrideMetadata(typeof(PlotView), new FrameworkPropertyMetadata(Brushes.Transparent));
        }

        public PlotModel Model
        {
            get => (PlotModel)GetValue(ModelProperty);
            set => SetValue(ModelProperty, value);
        }

        public PlotModel ActualModel => Model;

        Model IView.ActualModel => Model;

        public IController ActualController => _controller ?? (_controller = new PlotController());

        public OxyRect ClientArea => new OxyRect(0, 0, ActualWidth, ActualHeight);

        public void InvalidatePlot(bool updateData = true)
        {
            if (updateData)
                _updateData = true;
            Dispatcher.BeginInvoke(new Action(InvalidateVisual));
        }

        public void SetCursorType(CursorType cursorType)
        {
            Cursor = cursorType == CursorType.Pan ? Cursors.Hand
                : cursorType == CursorType.ZoomRectangle ? Cursors.SizeNWSE
                : cursorType == CursorType.ZoomHorizontal ? Cursors.SizeWE
                : cursorType == CursorType.ZoomVertical ? Cursors.SizeNS
                : Cursors.Arrow;
        }

        public void ShowZoomRectangle(OxyRect rectangle)
        {
            _zoomRectangle = rectangle;
            InvalidateVisual();
        }

        public void HideZoomRectangle()
        {
            _zoomRectangle = null;
            InvalidateVisual();
        }

        public void ShowTracker(TrackerHitResult trackerHitResult)
        {
            ToolTip = trackerHitResult?.Text;
        }

        public void HideTracker()
        {
            ToolTip = null;
        }

        public void SetClipboardText(string text)
        {
            Clipboard.SetText(text);
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            base.OnRender(drawingContext);
            drawingContext.DrawRectangle(Background, null, new Rect(0, 0, ActualWidth, ActualHeight));
            var model = Model;
            if (model == null || ActualWidth <= 0 || ActualHeight <= 0)
                return;
            var context = new DrawingRenderContext(drawingContext, VisualTreeHelper.GetDpi(this).PixelsPerDip);
            lock (model.SyncRoot)
            {
                if (!model.Background.IsInvisible())
                    context.DrawRectangle(ClientArea, model.Background, OxyColors.Undefined, 0, EdgeRenderingMode.Automatic);
                ((IPlotModel)model).Update(_updateData);
                _updateData = false;
                ((IPlotModel)model).Render(context, ClientArea);
            }
            if (_zoomRectangle is OxyRect zoom)
                drawingContext.DrawRectangle(new SolidColorBrush(Color.FromArgb(0x40, 0xFF, 0xFF, 0)), new Pen(Brushes.Black, 1),
                    new Rect(zoom.Left, zoom.Top, zoom.Width, zoom.Height));
        }

        protected override void OnMouseDown(MouseButtonEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            CaptureMouse();
            e.Handled = ActualController.HandleMouseDown(this, new OxyMouseDownEventArgs
            {
                ChangedButton = Button(e.ChangedButton),
                ClickCount = e.ClickCount,
                Position = Position(e),
                ModifierKeys = Modifiers()
            });
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            e.Handled = ActualController.HandleMouseMove(this, new OxyMouseEventArgs { Position = Position(e), ModifierKeys = Modifiers() });
        }

        protected override void OnMouseUp(MouseButtonEventArgs e)
        {
            base.OnMouseUp(e);
            ReleaseMouseCapture();
            e.Handled = ActualController.HandleMouseUp(this, new OxyMouseEventArgs { Position = Position(e), ModifierKeys = Modifiers() });
        }

        protected override void OnMouseWheel(MouseWheelEventArgs e)
        {
            base.OnMouseWheel(e);
            e.Handled = ActualController.HandleMouseWheel(this, new OxyMouseWheelEventArgs
                { Delta = e.Delta, Position = Position(e), ModifierKeys = Modifiers() });
        }

        private ScreenPoint Position(MouseEventArgs e)
        {
            var point = e.GetPosition(this);
            return new ScreenPoint(point.X, point.Y);
        }

        private static OxyMouseButton Button(MouseButton button) =>
            button == MouseButton.Left ? OxyMouseButton.Left
            : button == MouseButton.Middle ? OxyMouseButton.Middle
            : button == MouseButton.Right ? OxyMouseButton.Right
            : button == MouseButton.XButton1 ? OxyMouseButton.XButton1
            : OxyMouseButton.XButton2;

        private static OxyModifierKeys Modifiers()
        {
            var keys = OxyModifierKeys.None;
            if ((Keyboard.Modifiers & System.Windows.Input.ModifierKeys.Shift) != 0)
                keys |= OxyModifierKeys.Shift;
            if ((Keyboard.Modifiers & System.Windows.Input.ModifierKeys.Control) != 0)
                keys |= OxyModifierKeys.Control;
            if ((Keyboard.Modifiers & System.Windows.Input.ModifierKeys.Alt) != 0)
                keys |= OxyModifierKeys.Alt;
            return keys;
        }

        private static void ModelChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var view = (PlotView)d;
            ((IPlotModel)e.OldValue)?.AttachPlotView(null);
            ((IPlotModel)e.NewValue)?.AttachPlotView(view);
            view.InvalidatePlot();
        }
    }
}
