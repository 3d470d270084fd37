/*
 * Attached behavior for a ScrollViewer that turns a left click on the scroll bar track, outside
 * the thumb, into a page up or page down. The mouse handler works out the direction from where the
 * click falls relative to the thumb. It then raises a synthetic PreviewKeyDown with PageUp or
 * PageDown on the viewer, and the key handler pages it. Page keys typed by the user are paged by
 * the same key handler.
 */
#region using...

using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using MahApps.Metro.Controls;
using System.Linq;

#endregion

namespace VALNOTEC.Config.Two.Desktop.Behaviors
{
    public class ScrollViewerMousePagingBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(ScrollViewerMousePagingBehavior), new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(EnabledProperty);
        }

        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }

        private static void EnabledPropertyChangedCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            var scrollViewer = dependencyObject as ScrollViewer;

            if (scrollViewer == null)
                return;

            scrollViewer.PreviewMouseLeftButtonDown += (s, e) =>
            {
                // Only the first Track in the viewer's visual tree is used; without one the click
                // is left alone.
                var track = scrollViewer.FindVisualChildren<Track>().FirstOrDefault();

                if (track == null)
                    return;

                bool isTrackElementFocused = track.Parent is UIElement ? ((UIElement)track.Parent).IsMouseOver : false;
                // A missing thumb counts as hovered, so no paging happens in that case.
                bool isDragThumbFocused = track.Thumb?.IsMouseOver ?? true;

                if (isTrackElementFocused && !isDragThumbFocused)
                {
                    var thumbHeight = track.Thumb.ActualHeight;
                    var trackHeight = track.ActualHeight;

                    double thumbPointerPosition = VisualTreeHelper.GetOffset(track.Thumb).Y;

                    // Up spans from the track top to the thumb top, and down from the thumb bottom
                    // to the track bottom, compared with the pointer's Y. With a thumb offset of
                    // 40, a height of 30 and a track of 200, a click at 20 pages up, one at 100
                    // pages down, and one at 50 does neither.
                    var positionsUp = new double[] { 0, thumbPointerPosition };
                    var positionsDown = new double[] { thumbPointerPosition + thumbHeight, trackHeight };

                    double mousePosition = e.GetPosition(scrollViewer).Y;

                    bool isUp = mousePosition >= positionsUp[0] && mousePosition <= positionsUp[1];
                    bool isDown = mousePosition >= positionsDown[0] && mousePosition <= positionsDown[1];

                    Key replication = Key.None;

                    if (isUp)
                        replication = Key.PageUp;

                    // If neither range matches, replication stays Key.None and no event is raised
                    // below.
                    if (isDown)
                        replication = Key.PageDown;

                    try
                    {
                        ListView parentIf = scrollViewer.TryFindParent<ListView>();

                        var keyboardDevice = InputManager.Current.PrimaryKeyboardDevice;
                        // Falls back to the presentation source of the parent ListView when no
                        // keyboard source is active; any failure while building or raising the
                        // event is swallowed.
                        var activeSource = keyboardDevice.ActiveSource ?? PresentationSource.FromDependencyObject(parentIf);
                        var keyEventArgs =
                              new KeyEventArgs(keyboardDevice, activeSource, e.Timestamp, replication)
                              {
                                  RoutedEvent = UIElement.PreviewKeyDownEvent,
                                  Source = parentIf
                              };

                        if (isUp | isDown)
                        {
                            scrollViewer.RaiseEvent(keyEventArgs);
                            // Marking the press handled stops it from reaching the track's own
                            // handling below the viewer.
                            e.Handled = true;
                        }
                    }
                    catch
                    {
                    }
                }
            };

            scrollViewer.PreviewKeyDown += (s, e) =>
            {
                // Pages the viewer for any page key that reaches it, whether synthetic or typed.
                if (e.Key == Key.PageUp)
                    scrollViewer.PageUp();
                
                if (e.Key == Key.PageDown)
                    scrollViewer.PageDown();

                ListView parentIf = scrollViewer.TryFindParent<ListView>();
                // Marks a page key handled once paged so the list does not page again; other
                // keys stay unhandled so other handlers still see them.
                if (e.OriginalSource != parentIf || (e.Key != Key.PageUp && e.Key != Key.PageDown))
                {
                    e.Handled = e.Key == Key.PageUp || e.Key == Key.PageDown;
                }
            };
        }
    }
}
