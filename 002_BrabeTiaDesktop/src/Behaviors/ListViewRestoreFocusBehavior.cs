/*
 * Attached property that, when set on a ListView, hooks its Loaded and SelectionChanged events to
 * put the selection and keyboard focus back after the view model adds or removes items. The
 * ListView and a deferred-load flag sit in static fields, so OnLoaded and OnKeyEvent work on the
 * ListView that was enabled most recently. On a selection change, the DataContext must be an
 * IAddRemoveModel. Its AddedItem, RemovedItem, SavedIndex and IsMultiList values choose which item
 * container receives a synthetic left mouse-down. Each reaction first waits on a thread-pool task
 * and then runs its UI work through the ListView's dispatcher. After an add, a synthetic Tab moves
 * focus to a text box in another card.
 */
using BrabeTia.Desktop.Controls;
using BrabeTia.MvvmApp.ViewModels;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using ListBox = System.Windows.Controls.ListBox;
using ListView = System.Windows.Controls.ListView;
using Thread = System.Threading.Thread;

namespace BrabeTia.Desktop.Behaviors
{
    public class ListViewRestoreFocusBehavior : DependencyObject
    {
        /// <summary>
        /// Holds the ListView from the latest EnabledPropertyChangedCallback; OnLoaded and
        /// OnKeyEvent read this field rather than their own event source.
        /// </summary>
        private static ListView listView;

        public static readonly DependencyProperty EnabledProperty =
          DependencyProperty.RegisterAttached(
            "Enabled", typeof(bool),
            typeof(ListViewRestoreFocusBehavior),
            new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(EnabledProperty);
        }

        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }

        /// <summary>
        /// Runs on every change of Enabled, including a change to false, because the new value is
        /// never read; each call adds another Loaded and SelectionChanged subscription; targets
        /// that are not a ListView are ignored.
        /// </summary>
        private static void EnabledPropertyChangedCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            if (!(dependencyObject is ListView listView))
            {
                return;
            }

            ListViewRestoreFocusBehavior.listView = listView;
            ListViewRestoreFocusBehavior.listView.Loaded += OnLoaded;

            ListViewRestoreFocusBehavior.listView.SelectionChanged += OnSelectionChanged;
        }

        /// <summary>
        /// Set to false only when a selection change arrives while the list is empty and its
        /// containers are not generated; OnLoaded then replays the selection change.
        /// </summary>
        private static bool isLoaded = true;

        private static void OnLoaded(object sender, RoutedEventArgs e)
        {
            if (!isLoaded)
            {
                // Replays a change with no added items and one null removed item, sourced from the
                // stored ListView; with nothing selected, this takes the deselection path below.
                OnSelectionChanged(ListViewRestoreFocusBehavior.listView, new SelectionChangedEventArgs(Selector.SelectionChangedEvent, new object[0], new object[1]) { Source = ListViewRestoreFocusBehavior.listView });
            }
        }

        private static void OnSelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Reset on every entry; only the empty, not-yet-generated branch below sets it back to
            // false.
            isLoaded = true;
            object source = e?.Source;
            if (!(source is ListView list))
            {
                return;
            }

            // These two named lists are excluded from focus restoring.
            if (string.Equals(list.Name, "AdminListView", StringComparison.Ordinal))
            {
                return;
            }

            if (string.Equals(list.Name, "DefaultProfileListView", StringComparison.Ordinal))
            {
                return;
            }

            source = list.DataContext;
            if (!(source is IAddRemoveModel addRemoveModel))
            {
                return;
            }

            // Work is deferred to OnLoaded only when containers are pending and there are no
            // items; if items exist while containers are pending, processing continues.
            if (list.ItemContainerGenerator.Status != GeneratorStatus.ContainersGenerated)
            {
                if (list.Items == null || list.Items.Count == 0)
                {
                    isLoaded = false;
                    return;
                }
            }

            // One synthetic left mouse-down, shared by every branch below, is raised on an item
            // container to imitate a click on it.
            MouseButtonEventArgs clickEventArgs = new MouseButtonEventArgs(Mouse.PrimaryDevice, 0, MouseButton.Left)
            {
                RoutedEvent = UIElement.MouseDownEvent,
                Source = e.Source
            };

            // Pure deselection (items removed, none added, nothing still selected): RemovedItem is
            // cleared and, after 100 ms, the container at SavedIndex is clicked if it exists.
            if (e.RemovedItems.Count > 0 && e.AddedItems.Count == 0 && list.SelectedItems.Count == 0)
            {
                try
                {
                    addRemoveModel.RemovedItem = false;
                    // The wait runs off the UI thread, and the container lookup then happens on
                    // the dispatcher, after the ListView has had time to rebuild its items.
                    Task.Run(() =>
                    {
                        Thread.Sleep(100);
                        list.Dispatcher.Invoke(() =>
                        {
                            IList<ListViewItem> viewItems = list.GetAllViewItems<ListViewItem>();
                            // Bounds check: with SavedIndex 3 and only 3 containers, nothing is
                            // clicked.
                            if (addRemoveModel.SavedIndex >= 0 &&
                                addRemoveModel.SavedIndex < viewItems.Count)
                            {
                                viewItems[addRemoveModel.SavedIndex]?.RaiseEvent(clickEventArgs);
                            }
                        });
                    });
                }
                catch
                {
                }
            }

            // From here on, only changes that added exactly one item continue, except
            // ConnectionsListView, which continues for any change.
            if (e.AddedItems.Count != 1 && !string.Equals(list.Name, "ConnectionsListView", StringComparison.Ordinal))
            {
                return;
            }

            #region Added Event
            // The added path runs only when the model flagged an add and exactly one item is now
            // selected.
            if (e.AddedItems.Count == 1 &&
                addRemoveModel.AddedItem &&
                list.SelectedItems.Count == 1)
            {
                try
                {
                    addRemoveModel.AddedItem = false;
                    Task.Run(() =>
                    {
                        // Waits 100 ms when SavedIndex is above 0, otherwise 200 ms.
                        Thread.Sleep(addRemoveModel.SavedIndex > 0 ? 100 : 200);
                        list.Dispatcher.Invoke(() =>
                        {
                            IList<ListViewItem> viewItems = list.GetAllViewItems<ListViewItem>();
                            UIElement uelement = null;
                            // SavedIndex is preferred; the selected index is used only for
                            // multi-list models, and nothing is clicked if neither index is in
                            // range.
                            if (addRemoveModel.SavedIndex >= 0 &&
                                addRemoveModel.SavedIndex < viewItems.Count)
                            {
                                uelement = viewItems[addRemoveModel.SavedIndex];
                            }
                            else if (addRemoveModel.IsMultiList &&
                                        list.SelectedIndex >= 0 &&
                                        list.SelectedIndex < viewItems.Count)
                            {
                                uelement = viewItems[list.SelectedIndex];
                            }
                            uelement?.RaiseEvent(clickEventArgs);

                            // After another 200 ms, a Tab key event is passed straight to
                            // OnKeyEvent rather than raised on an element.
                            Task.Run(() =>
                            {
                                Thread.Sleep(200);
                                listView.Dispatcher.Invoke(() =>
                                {
                                    PresentationSource keySource = Keyboard.PrimaryDevice.ActiveSource ??
                                                                PresentationSource.FromDependencyObject(listView);
                                    OnKeyEvent(new KeyEventArgs(Keyboard.PrimaryDevice, keySource, 0, Key.Tab)
                                    {
                                        RoutedEvent = UIElement.KeyDownEvent,
                                        Source = list
                                    });
                                });
                            });

                        });
                    });
                }
                catch
                {
                }
            }
            #endregion
            // Removal path for models that flagged RemovedItem; it can also run in the same call
            // after the added path.
            if (addRemoveModel.RemovedItem)
            {
                if (addRemoveModel is IRestoreFocusViewSkipper addRemoveModelAsHooking)
                {
                    // Calls coming from a validation failure leave RemovedItem set and skip
                    // restoring; calls from the search view clear both flags and skip it once.
                    if (addRemoveModelAsHooking.CalledFromValidationFail)
                    {
                        return;
                    }
                    else if (addRemoveModelAsHooking.CalledFromSearchView)
                    {
                        addRemoveModelAsHooking.CalledFromSearchView = false;
                        addRemoveModel.RemovedItem = false;
                        return;
                    }
                }

                try
                {
                    addRemoveModel.RemovedItem = false;
                    Task.Run(() =>
                    {
                        // Waits 300 ms, then uses the same SavedIndex-first,
                        // selected-index-fallback choice as the added path.
                        Thread.Sleep(300);
                        list.Dispatcher.Invoke(() =>
                        {
                            IList<ListViewItem> viewItems = list.GetAllViewItems<ListViewItem>();
                            if (addRemoveModel.SavedIndex >= 0 && addRemoveModel.SavedIndex < viewItems.Count)
                            {
                                viewItems[addRemoveModel.SavedIndex]?.RaiseEvent(clickEventArgs);
                            }
                            else if (addRemoveModel.IsMultiList && list.SelectedIndex >= 0 && list.SelectedIndex < viewItems.Count)
                            {
                                viewItems[list.SelectedIndex]?.RaiseEvent(clickEventArgs);
                            }
                        });
                    });
                }
                catch { }
            }
        }

        /// <summary>
        /// Handles Tab only: it finds the MaterialCard children of the MainElements Grid above the
        /// stored ListView and focuses the first TextBox inside the chosen card.
        /// </summary>
        private static void OnKeyEvent(KeyEventArgs e)
        {
            if (e.Key == Key.Tab)
            {
                List<MaterialCard> materialCards = listView.VisualParentSearch<Grid>("MainElements").VisualChildrenSearch<MaterialCard>();
                try
                {
                    // The card index is 2 for multi-list models, otherwise 1; an
                    // IAddRemoveModelExtended replaces it with AddedEventSpecialIndex, where -1
                    // cancels. Any exception in this block, such as an out-of-range card index, is
                    // swallowed.
                    int index = (listView.DataContext as IAddRemoveModel).IsMultiList ? 2 : 1;
                    if (listView.DataContext is IAddRemoveModelExtended)
                    {
                        index = (listView.DataContext as IAddRemoveModelExtended).AddedEventSpecialIndex;
                    }

                    if (index == -1)
                    {
                        return;
                    }

                    ListView focusList = materialCards.ElementAt(index).VisualDownwardSearch<ListView>();
                    focusList.VisualChildrenSearch<ListViewItem>();
                    TextBox textBox = focusList.VisualDownwardSearch<TextBox>();
                    if (textBox != null)
                    {
                        // Focus goes to the templated TextItem parent first and then to the
                        // TextBox; the caret moves to the start, and non-empty text is fully
                        // selected.
                        Keyboard.ClearFocus();
                        TextItem textBoxParent = textBox.TemplatedParent as TextItem;
                        textBoxParent.Focus();
                        Keyboard.Focus(textBoxParent);
                        textBox.Focus();
                        Keyboard.Focus(textBox);
                        textBox.CaretIndex = 0;
                        if (textBox.Text.Length > 0)
                        {
                            textBox.SelectAll();
                        }
                    }
                }
                catch
                {
                }
            }
        }
    }
}
