/*
 * Keeps selection consistent across several ListViews by deselecting an item when keyboard focus
 * moves elsewhere. PreviewLostKeyboardFocus decides whether an item's selection survives as focus
 * leaves it. GotKeyboardFocus cleans up when focus lands on an item bound to a different kind of
 * data. Items bound to a BaseViewModel are exempt as the item losing focus. Any exception inside
 * either handler is swallowed, so for example a null DataContext reached by a GetType call leaves
 * the selection unchanged.
 */
using System.Windows;
using System.Windows.Controls;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.ViewModels;

namespace BrabeTia.Desktop.Behaviors
{
    public class ListViewDeselectOtherListsBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(ListViewDeselectOtherListsBehavior),
                new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(EnabledProperty);
        }

        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }

        private static void EnabledPropertyChangedCallback(DependencyObject dependencyObject,
            DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            if (!(dependencyObject is ListView namedListView))
                return;

            namedListView.PreviewLostKeyboardFocus += (s, e) =>
            {
                try
                {
                    var newFocus = e.NewFocus;
                    if (e.OldFocus is ListViewItem oldFocus && !(oldFocus.DataContext is BaseViewModel))
                    {
                        if (newFocus is FrameworkElement newFocusElement)
                        {
                            // When focus moves into a dialog, the item stays selected, and
                            // handling the preview event cancels the focus change itself.
                            if (newFocusElement.DataContext is IDialogWindow)
                            {
                                oldFocus.IsSelected = true;
                                e.Handled = true;
                            }
                            else if (newFocus is Button && namedListView.DataContext.GetType() == newFocusElement.DataContext.GetType())
                            {
                                // This runs when focus went to a Button whose DataContext has the
                                // same runtime type as the list's own DataContext; the item stays
                                // selected.
                                oldFocus.IsSelected = true;
                            }
                            else if (!(newFocusElement is ListViewItem) || (newFocusElement.DataContext is ListItemModel))
                            {
                                // Focus leaving for a non-item element, or for an item bound to a
                                // ListItemModel, deselects the item. Focus moving to a
                                // ListViewItem bound to anything else leaves the selection as it
                                // is.
                                oldFocus.IsSelected = false;
                            }
                        }
                    }
                }
                catch
                {
                    // ignore
                }
            };

            namedListView.GotKeyboardFocus += (s, e) =>
            {
                try
                {
                    if (e.NewFocus is ListViewItem newListViewItem)
                    {
                        if (e.OldFocus is ListViewItem oldListViewItem)
                        {
                            // Leaving an item bound to a MenuItemModel never deselects it.
                            if (oldListViewItem.DataContext is MenuItemModel)
                                return;

                            // Example: moving from an item bound to type A to one bound to type B
                            // deselects the A item; moving between two A items does nothing here.
                            if (!(oldListViewItem.DataContext is BaseViewModel) &&
                                !(newListViewItem.DataContext is BaseViewModel) &&
                                oldListViewItem.DataContext.GetType() != newListViewItem.DataContext.GetType())
                            {
                                oldListViewItem.IsSelected = false;
                            }

                            // Moving from a model item to an item bound to a BaseViewModel also
                            // deselects the model item.
                            if (!(oldListViewItem.DataContext is BaseViewModel) && newListViewItem.DataContext is BaseViewModel &&
                                !(oldListViewItem.DataContext is MenuItemModel))
                            {
                                oldListViewItem.IsSelected = false;
                            }
                        }
                    }
                }
                catch
                {
                    // ignore
                }
            };
        }
    }
}
