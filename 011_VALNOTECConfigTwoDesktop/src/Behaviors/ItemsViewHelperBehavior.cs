/*
 * Attached behavior for WPF ListView menus. When it is set on a ListView, it wires item-level
 * mouse, keyboard and focus handlers once the list loads. On Loaded it realizes the item
 * containers and sorts each item by its menu model type. For the list named RightMenuListView, it
 * also keeps item visibility in step with the main view model's start-view state. Channel nodes
 * open their content through the MainViewModel of the most recently loaded list, which is kept in
 * a static field, and their first button is recolored as focus enters and leaves. Right-menu
 * clicks are split between a preview mouse-down that sets a shared flag and a mouse-up that acts
 * on it.
 */
#region using...

using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Controls;
using BrabeTia.Desktop.Behaviors;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.Models.ListModels;
using VALNOTEC.Config.Two.Core.ViewModels;

#endregion

namespace VALNOTEC.Config.Two.Desktop.Behaviors
{
    public class ItemsViewHelperBehavior : DependencyObject
    {
        /// <summary>
        /// Setting this attached property on a ListView runs the callback that registers the
        /// handlers; on any other element type the callback returns without doing anything.
        /// </summary>
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(ItemsViewHelperBehavior), new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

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
            var itemsView = dependencyObject as ListView;

            if (itemsView == null)
                return;

            itemsView.Loaded += ListView_Loaded;
            itemsView.PreviewMouseDown += ListView_PreviewMouseDown;
            // While the left button is held and the list has mouse capture, capture is released on
            // each move, so dragging across the list does not keep routing the mouse to the list.
            itemsView.MouseMove += (s, e) =>
            {
                if (itemsView.IsMouseCaptured && (e.LeftButton == MouseButtonState.Pressed))
                    itemsView.ReleaseMouseCapture();
            };
        }

        /// <summary>
        /// Most recently loaded ListView. The channel-node handlers below read its DataContext as
        /// the MainViewModel, so they depend on that list having loaded last.
        /// </summary>
        private static ListView _loadedListView;
        private static void ListView_Loaded(object sender, RoutedEventArgs e)
        {
            ListView listView = sender as ListView;

            if (listView == null)
                return;

            _loadedListView = listView;

            // Forces layout so item containers exist before ContainerFromIndex is called; any
            // index whose container is still not generated returns null and is skipped.
            listView.UpdateLayout();

            for (int i = 0; i < _loadedListView.ItemContainerGenerator.Items.Count; i++)
            {
                var lvi = listView.ItemContainerGenerator.ContainerFromIndex(i) as ListViewItem;
                if (lvi != null)
                    AddActionsForListItem(listView, ref lvi);
            }

            if (listView?.Name == "RightMenuListView")
            {
                var mainModel = listView.DataContext as MainViewModel;

                // Collapses an item only when its model is HiddenInStartView and the main model is
                // InStartView: true and true gives Collapsed, true and false gives Visible. Every
                // other realized item is made visible again, so the pass can rerun whenever the
                // menu changes.
                void viewItemsVisibilityUpdate(object s, EventArgs ea)
                {
                    for (int i = 0; i < listView.ItemContainerGenerator.Items.Count; i++)
                    {
                        if (listView.ItemContainerGenerator.ContainerFromIndex(i) is ListViewItem lvi)
                        {
                            var menuModel = lvi.Content as MenuItemBaseModel;

                            lvi.Visibility = menuModel.HiddenInStartView && mainModel.InStartView ? Visibility.Collapsed : Visibility.Visible;
                        }
                    }
                    listView.UpdateLayout();
                }

                mainModel.RightMenuUpdated += viewItemsVisibilityUpdate;

                // Runs once right away so the initial state is applied without waiting for the
                // first RightMenuUpdated event.
                viewItemsVisibilityUpdate(null, null);
            }
        }

        private static void ListView_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            // Swallows right and middle button presses at list level so only the left button
            // reaches item selection and activation.
            e.Handled = e.ChangedButton != MouseButton.Left;
        }

        /// <summary>
        /// Sorts a container into one of three cases by its content: a MenuItemModel leaf, a
        /// MenuNodeModel that carries content, or anything else, which is made neither focusable
        /// nor hit-testable. Every container gets the focus preview handler whichever case applies.
        /// </summary>
        private static void AddActionsForListItem(ListView listView, ref ListViewItem lvi)
        {
            MenuItemBaseModel menuItemBaseModel = lvi.Content as MenuItemBaseModel;

            if (menuItemBaseModel is MenuItemModel)
            {
                lvi.PreviewMouseDown += ListItem_PreviewMouseDown;
                lvi.PreviewKeyDown += ListItem_PreviewKeyDown;

                // Items of the right menu also get the click and key activation path that ends in
                // SetContentCommand.
                if (listView.Name == "RightMenuListView")
                {
                    lvi.KeyDown += ListItemRight_KeyDown;
                    lvi.PreviewMouseDown += ListItemRight_PreviewMouseDown;
                    lvi.MouseUp += ListItemRight_MouseUp;
                }
            }
            else if (menuItemBaseModel is MenuNodeModel menuNodeModel && menuNodeModel.Content != null)
            {
                lvi.PreviewMouseDown += ListItem_PreviewMouseDown;
                lvi.PreviewKeyDown += ListItem_PreviewKeyDown;
                lvi.LostKeyboardFocus += ListItem_LostKeyboardFocus;
            }
            else
            {
                lvi.Focusable = false;
                lvi.IsHitTestVisible = false;
            }

            lvi.PreviewGotKeyboardFocus += ListItem_PreviewGotKeyboardFocus;
        }

        /// <summary>
        /// Shared by all right-menu items. It is set by a left preview mouse-down, and the next
        /// mouse-up acts on it and then clears it, so a mouse-up without a matching press does
        /// nothing.
        /// </summary>
        static bool handledMouse = false;
        private static void ListItemRight_MouseUp(object sender, MouseButtonEventArgs e)
        {
            if (!(sender is ListViewItem listItem))
                return;

            if (handledMouse)
            {
                var listView = listItem.VisualParentSearch<ListView>();
                var mainModel = listView.DataContext as MainViewModel;

                // Clears focus from every item of the list before switching content.
                foreach (var li in listView.GetAllViewItems<ListViewItem>())
                    li.ClearFocusFrom();

                mainModel.SetContentCommand(listItem.Content);
            }

            handledMouse = false;
        }
        private static void ListItemRight_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            if (!(sender is ListViewItem))
                return;

            // Marking the press handled keeps the default ListView selection from reacting;
            // activation waits for ListItemRight_MouseUp.
            if (e.ChangedButton == MouseButton.Left && e.LeftButton == MouseButtonState.Pressed)
            {
                handledMouse = true;
                e.Handled = true;

                IInputElement oldFocus = Keyboard.FocusedElement;

                // When a password field holds keyboard focus, a PreviewLostKeyboardFocus event is
                // raised on it by hand, with the field as source and the clicked element as new
                // focus, so the field's handlers for leaving it run.
                if (oldFocus is Control control && control.DataContext is PasswordTextListItemModel passwordItem)
                {
                    var newFocusEventArgs = new KeyboardFocusChangedEventArgs(Keyboard.PrimaryDevice, e.Timestamp, oldFocus, e.Source as IInputElement)
                    {
                        RoutedEvent = UIElement.PreviewLostKeyboardFocusEvent,
                        Source = oldFocus
                    };
                    (oldFocus as UIElement)?.RaiseEvent(newFocusEventArgs);
                }
            }
        }

        private static void ListItemRight_KeyDown(object sender, KeyEventArgs e)
        {
            if (!(sender is ListViewItem listItem))
                return;

            // Space and Return activate the item like a click; Left and Right are consumed so they
            // do nothing inside the right menu.
            if (e.Key == Key.Space || e.Key == Key.Return)
            {
                var listView = listItem.VisualParentSearch<ListView>();
                var mainModel = listView.DataContext as MainViewModel;

                foreach (var li in listView.GetAllViewItems<ListViewItem>())
                    li.ClearFocusFrom();

                e.Handled = true;
                mainModel.SetContentCommand(listItem.Content);
            }
            else if (e.Key == Key.Left || e.Key == Key.Right)
            {
                e.Handled = true;
            }
        }

        private static void ListItem_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            var oldListItem = e.OldFocus as ListViewItem;

            // Restores the channel node's first button to the normal header foreground, undoing
            // the highlight set in ListItem_PreviewGotKeyboardFocus.
            if (oldListItem != null && IsChannelsNode(oldListItem.Content))
            {
                var badge = oldListItem.VisualDownwardSearch<Button>();
                var menuBrush = Application.Current.FindResource("LeftMenuHeaderButtonForeground") as SolidColorBrush;
                badge.Foreground = menuBrush;
            }
        }

        private static void ListItem_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            // Return or Space on a channel node opens it through SetContent with false, using the
            // MainViewModel of the last loaded list, and consumes the key.
            if (sender is ListViewItem li && IsChannelsNode(li.DataContext))
            {
                if (e.Key == Key.Return || e.Key == Key.Space)
                {
                    MainViewModel mainModel = (MainViewModel)_loadedListView.DataContext;
                    var node = (MenuNodeModel)li.DataContext;
                    mainModel.SetContent(node, false);
                    e.Handled = true;
                }
            }

            var listView = sender as ListView;

            if (listView == null)
                return;

            if (e.Key == Key.Return || e.Key == Key.Right)
            {
                if (e.Source is ListViewItem listItem)
                {
                    listView.SelectedItem = listItem.Content;
                    e.Handled = true;
                }
            }
        }

        private static void ListItem_PreviewMouseDown(object sender, MouseButtonEventArgs e)
        {
            // Non-left presses are swallowed at item level as well.
            if (e.ChangedButton != MouseButton.Left)
            {
                e.Handled = true;
                return;
            }

            // A left press whose source element has a channel node as DataContext opens that node
            // directly and is marked handled.
            if (e.Source is FrameworkElement fe && IsChannelsNode(fe.DataContext))
            {
                var mainModel = (MainViewModel)_loadedListView.DataContext;
                var node = (MenuNodeModel)fe.DataContext;
                mainModel.SetContent(node, false);
                e.Handled = true;
            }
        }

        private static void ListItem_PreviewGotKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            if (e.NewFocus is ListViewItem newListItem)
            {
                // Items of the right menu keep the default focus behavior.
                var isFocusInsideRightPanel = newListItem.VisualParentSearch<ListView>().Name == "RightMenuListView"; 

                if (isFocusInsideRightPanel)
                    return;

                if (newListItem.Content is MenuItemModel newItemModel)
                {
                    if (newItemModel.Content is UsersViewModel)
                    {
                        // Refuses focus to the users item when focus comes from the
                        // UserAccessPassword element or from any element of the access dialog, so
                        // focus stays in that dialog.
                        if (e.OldFocus is FrameworkElement oldFocusElement && (oldFocusElement.Name == "UserAccessPassword" || oldFocusElement.DataContext is AccessToModifyUsersDialogViewModel))
                        {
                            e.Handled = true;
                            return;
                        }
                    }
                }
                else
                {
                    // A channel node accepts focus and highlights its first button with the
                    // ButtonFlatFocused brush. Any other node refuses focus, because a handled
                    // PreviewGotKeyboardFocus cancels the focus change.
                    if (IsChannelsNode(newListItem.Content))
                    {
                        var badge = newListItem.VisualDownwardSearch<Button>();
                        var menuBrush = Application.Current.FindResource("ButtonFlatFocused") as SolidColorBrush;
                        badge.Foreground = menuBrush;
                    }
                    else
                        e.Handled = true;
                }
            }
        }

        /// <summary>
        /// True only for a MenuNodeModel whose Content is a ConnectionChannelsBaseViewModel; null
        /// and any other content give false.
        /// </summary>
        static bool IsChannelsNode(object content)
        {
            return content is MenuNodeModel node && (node.Content is ConnectionChannelsBaseViewModel);
        }
    }
}
