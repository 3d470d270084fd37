/*
 * Attached property that, when set on a MenuItem, raises a synthetic Return key-down on that item
 * 500 ms after it loads, but only if the application is active at that moment. An item that is
 * already loaded is handled at once; otherwise the handler waits for Loaded.
 */
using BrabeTia.Desktop.Utils;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace BrabeTia.Desktop.Behaviors
{
    public class MenuItemPlacement : DependencyObject
    {
        /// <summary>
        /// Only the last MenuItem whose placement changed is kept; MenuItem_Loaded acts on the
        /// sender.
        /// </summary>
        private static MenuItem _menuItem;
        /// <summary>
        /// The default is Bottom, and the callback fires only when the effective value changes, so
        /// setting Bottom on a fresh item triggers nothing.
        /// </summary>
        public static readonly DependencyProperty MenuPlacementProperty =
            DependencyProperty.RegisterAttached("MenuPlacement", typeof(PlacementMode), typeof(MenuItemPlacement), new FrameworkPropertyMetadata(PlacementMode.Bottom, OnMenuPlacementChanged));

        public static PlacementMode GetMenuPlacement(DependencyObject obj) =>
            (PlacementMode)obj.GetValue(MenuPlacementProperty);

        public static void SetMenuPlacement(DependencyObject obj, PlacementMode value) => obj.SetValue(MenuPlacementProperty, value);

        private static void OnMenuPlacementChanged(DependencyObject o, DependencyPropertyChangedEventArgs e)
        {
            if (o is MenuItem menuItem)
            {
                _menuItem = menuItem;
                if (menuItem.IsLoaded)
                {
                    // An item that is already loaded gets no further Loaded event, so the handler
                    // is called directly.
                    MenuItem_Loaded(_menuItem, null);
                    return;
                }
                // The handler stays subscribed, so it runs again each time the item is loaded.
                menuItem.Loaded += MenuItem_Loaded;
            }
        }

        private static void MenuItem_Loaded(object sender, RoutedEventArgs e)
        {
            var menuItem = (MenuItem)sender;
            var window = Window.GetWindow(menuItem);

            // The delay and the IsApplicationActive check run on a thread-pool thread; only
            // raising the key event goes back to the item's dispatcher.
            Task.Run(() =>
            {
                Thread.Sleep(500);
                if (MainWindowHelper.IsApplicationActive)
                {
                    menuItem.Dispatcher.Invoke(() =>
                        {
                            // Uses the active keyboard source, or the item's own presentation
                            // source when none is active.
                            PresentationSource source = Keyboard.PrimaryDevice.ActiveSource ??
                                                        PresentationSource.FromDependencyObject(menuItem);
                            KeyEventArgs newEvent = new KeyEventArgs(Keyboard.PrimaryDevice, source, 0, Key.Return)
                            {
                                RoutedEvent = UIElement.KeyDownEvent,
                                Source = menuItem
                            };
                            menuItem.RaiseEvent(newEvent);
                        });
                }
            });
        }
    }
}
