/*
 * Adds keyboard and scrolling conveniences to ListViews through two attached flags. Enabled
 * filters mouse presses, keeps the selected item scrolled into view, and maps Delete, Add and
 * OemPlus key releases to named remove and add buttons found near the list. BlockingKeys can be
 * set on any Control and swallows Home, End and paging keys unless the control is bound to a
 * slider list model.
 */
using BrabeTia.Desktop.Controls;
using BrabeTia.MvvmApp.Models.ListModels;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BrabeTia.Desktop.Behaviors
{
    public class ListViewKeyboardBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(ListViewKeyboardBehavior),
                new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        public static readonly DependencyProperty BlockingKeysProperty =
            DependencyProperty.RegisterAttached("BlockingKeys", typeof(bool), typeof(ListViewKeyboardBehavior),
                new UIPropertyMetadata(false, BlockingPropertyChangedCallback));

        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(EnabledProperty);
        }

        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }

        public static bool GetBlockingKeys(DependencyObject obj)
        {
            return (bool)obj.GetValue(BlockingKeysProperty);
        }

        public static void SetBlockingKeys(DependencyObject obj, bool value)
        {
            obj.SetValue(BlockingKeysProperty, value);
        }

        private static void EnabledPropertyChangedCallback(DependencyObject dependencyObject,
            DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            if (!(dependencyObject is ListView namedListView))
                return;

            namedListView.PreviewMouseDown += (s, e) =>
            {
                // Only left-button presses reach the list; right, middle and other presses are
                // handled here.
                if (e.ChangedButton != MouseButton.Left)
                    e.Handled = true;
            };

            namedListView.PreviewLostKeyboardFocus += (s, e) =>
            {
                return;
            };

            namedListView.SourceUpdated += (s, e) =>
            {
                namedListView.ScrollIntoView(namedListView.SelectedItem);
            };

            namedListView.SelectionChanged += (s, e) =>
            {
                namedListView.ScrollIntoView(namedListView.SelectedItem);
            };

            // This runs only when exactly one item is selected. The scroll happens 10 ms later,
            // after the await resumes on the UI thread's context.
            namedListView.Items.CurrentChanged += async (s, e) =>
            {
                if (namedListView.SelectedItems.Count != 1)
                    return;

                await System.Threading.Tasks.Task.Delay(10);
                namedListView.ScrollIntoView(namedListView.SelectedItem);
            };

            namedListView.KeyUp += (s, e) =>
            {
                if (e.Key == Key.Delete || e.Key == Key.Add || e.Key == Key.OemPlus)
                {
                    // Delete maps to the remove button, while Add and OemPlus both map to the add
                    // button.
                    string baseName = e.Key == Key.Delete ? "RemoveButton" : "AddButton";
                    // Buttons are looked up under the nearest ScrollViewer ancestor. If none are
                    // found there, the search moves to the nearest MaterialCard ancestor.
                    var btns = BehaviorHelper.VisualChildrenSearch<Button>(
                        BehaviorHelper.VisualParentSearch<ScrollViewer>(namedListView, null));

                    if (!btns.Any())
                        btns = BehaviorHelper.VisualChildrenSearch<Button>(BehaviorHelper.VisualParentSearch<MaterialCard>(namedListView, null));

                    // Example: for a list named "TagsListView" and the Delete key, this gives
                    // "RemoveButtonTags", and the first button named either that or plain
                    // "RemoveButton" is activated.
                    string buttonName = baseName + namedListView.Name.Replace("ListView", "");
                    BehaviorHelper.ActivateButton(btns.FirstOrDefault(btn => btn.Name == buttonName || btn.Name == baseName));
                }
            };
        }

        private static void BlockingPropertyChangedCallback(DependencyObject dependencyObject,
            DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            if (!(dependencyObject is Control dependentControl))
                return;

            // Key.Next and Key.Prior are the PageDown and PageUp keys.
            Key[] blockedKeys =
            {
                Key.Home,
                Key.BrowserHome,
                Key.End,
                Key.Next,
                Key.Prior,
            };

            dependentControl.PreviewKeyDown += (s, e) =>
            {
                // Matching is on exact runtime type, so subclasses of the slider models are still
                // blocked.
                var disableBlockingBySource = new[] { typeof(SliderListItemModel), typeof(SliderFloatingListItemModel) };
                if (disableBlockingBySource.Contains(dependentControl.DataContext?.GetType()))
                    return;

                // A ListItemModel is also exempt when any element of its Items has one of the
                // slider types; an empty Items collection does not exempt it.
                if (dependentControl.DataContext is ListItemModel item && disableBlockingBySource.Intersect(item.Items.Select(el => el.GetType())).Any())
                    return;

                if (blockedKeys.Contains(e.Key))
                    e.Handled = true;
            };
        }
    }
}
