/*
 * Attached behavior that steers keyboard focus between the profiles list, the default profile list
 * and the right-hand profile fields of the transmitter view. When focus enters a list item from a
 * button of a profile or default profile view model, it selects and focuses the first entry of the
 * other list and simulates a click on it. A static flag lets the focus change this causes pass
 * through once. Tab on the default profile list jumps into the first text box of the right column.
 */
#region using...

using System;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using System.Windows.Controls;
using BrabeTia.Desktop.Behaviors;
using BrabeTia.Desktop.Controls;
using System.Collections.Generic;
using VALNOTEC.Config.Two.Core.ViewModels;

#endregion

namespace VALNOTEC.Config.Two.Desktop.Behaviors
{
    public class ProfilesListViewBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(ProfilesListViewBehavior), new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

        public static bool GetEnabled(DependencyObject obj)
        {
            return (bool)obj.GetValue(EnabledProperty);
        }

        public static void SetEnabled(DependencyObject obj, bool value)
        {
            obj.SetValue(EnabledProperty, value);
        }

        /// <summary>
        /// Shared by every list using this behavior. It is set just before focus is moved by code
        /// and cleared by the next PreviewGotKeyboardFocus, which then returns without acting.
        /// </summary>
        private static bool skipNextFocus = false;
        private static void EnabledPropertyChangedCallback(DependencyObject dependencyObject, DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs)
        {
            var listView = dependencyObject as ListView;

            if (listView == null)
                return;

            listView.PreviewGotKeyboardFocus += (s, e) =>
            {
                // This is needed in case when we set focus in default list view on its first element because of focusing with Tab button and trying to set
                // focus back to the stop screens fields (this event handler will catch that case infinitely while handling is not true and will skip further
                // execution of focusing by shift + tab while executing indirect recursion).
                if (skipNextFocus)
                {
                    skipNextFocus = false;
                    return;
                }

                if (e.NewFocus is ListViewItem)
                {
                    if (e.OldFocus is Button button)
                    {
                        // A button of a CellularNetworkProfileTransmitterViewModel leads to the
                        // default profile list, and a button of a
                        // CellularNetworkDefaultProfileTransmitterViewModel leads to the profiles
                        // list.
                        bool isFocusingFromProfilesContext = IsFocusingFromProfilesContext(button.DataContext);
                        bool isFocusingFromDefaultProfileContext = IsFocusingFromDefaultProfileContext(button.DataContext);

                        // Called only for handling situation when focus comes from transmitter's buttons (or 'Copy from Receiver' button).
                        if (!(isFocusingFromProfilesContext || isFocusingFromDefaultProfileContext))
                            return;

                        try
                        {
                            // Select first available element.
                            var stopScreens = listView.VisualParentSearch<FrameworkElement>("MainElements");
                            // The view model is the DataContext of the first ScrollViewer below
                            // the ancestor named MainElements. A missing element or null model
                            // throws, and the empty catch leaves focus to move normally.
                            var mainModel = stopScreens
                                .VisualChildrenSearch<ScrollViewer>()
                                .First()
                                .DataContext as CellularNetworkProfilesTransmitterViewModel;

                            IEnumerable<CellularNetworkProfileTransmitterBaseViewModel> profilesList = isFocusingFromProfilesContext
                                ? mainModel.DefaultProfileViewModels.OfType<CellularNetworkProfileTransmitterBaseViewModel>()
                                : mainModel.ProfilesViewModels.OfType<CellularNetworkProfileTransmitterBaseViewModel>();

                            if (profilesList.Any())
                            {
                                // One list gets index 0 and the other -1. For example, coming from
                                // a profile button gives default index 0, profile index -1, and
                                // SelectedItem set to the first default profile.
                                mainModel.SelectedIndexDefaultProfile = isFocusingFromProfilesContext ? 0 : -1;
                                mainModel.SelectedIndexProfile = isFocusingFromProfilesContext ? -1 : 0;

                                mainModel.SelectedItem = profilesList.FirstOrDefault();

                                // The target list is located by type below MainElements: an
                                // ExtendedListView for the profiles list and a ListView for the
                                // default list.
                                ItemsControl itemsControl = !isFocusingFromProfilesContext
                                    ? stopScreens.VisualDownwardSearch<ExtendedListView>(exactClass: false)
                                    : stopScreens.VisualDownwardSearch<ListView>(exactClass: true);

                                var listItem = itemsControl.ItemContainerGenerator.ContainerFromIndex(0) as ListViewItem;

                                // Set before focusing, because Keyboard.Focus raises this same
                                // preview event again; the flag makes that nested call return at
                                // once instead of redirecting a second time.
                                skipNextFocus = true;
                                Keyboard.Focus(listItem);
                                listItem.Focus();
                                // The simulated left click makes the first item act as if chosen
                                // with the mouse. Marking the event handled then cancels the focus
                                // change that started all this.
                                listItem.ClickElement(e.Source, MouseButton.Left);
                                e.Handled = true;
                            }
                        }
                        catch { }
                    }
                }
            };

            listView.PreviewKeyDown += (s, e) =>
            {

                // Only Tab without Shift on the list named defaultprofilelistview, compared in
                // lower case, is redirected; Shift+Tab and other lists keep normal navigation.
                if (listView.Name.ToLower() == "defaultprofilelistview" && e.Key == Key.Tab && !e.KeyboardDevice.Modifiers.HasFlag(ModifierKeys.Shift))
                {
                    // Handling workaround related to pressing Tab at last field of the last profile item...

                    var allControls = listView
                        .VisualParentSearch<FrameworkElement>("MainElements")
                        .VisualChildrenSearch<ContentControl>();
                    try
                    {
                        var rightColumnLv = allControls
                            .First(el => el.Name == "ProfileViewRightColumn")
                            .VisualDownwardSearch<ListView>();

                        var listItems = rightColumnLv.VisualChildrenSearch<ListViewItem>();

                        var rightColumnTextBox = rightColumnLv.VisualDownwardSearch<TextBox>();

                        // Focus is cleared, then set on the TextItem holding the text box, then on
                        // the box itself, each both logically and as keyboard focus.
                        Keyboard.ClearFocus();

                        var item = rightColumnTextBox.TemplatedParent as TextItem;
                        item.Focus();
                        Keyboard.Focus(item);
                        rightColumnTextBox.Focus();
                        Keyboard.Focus(rightColumnTextBox);

                        // The caret goes to the start and any existing text is selected so typing
                        // replaces it; an empty box is only focused.
                        rightColumnTextBox.CaretIndex = 0;

                        if (rightColumnTextBox.Text.Length > 0)
                            rightColumnTextBox.SelectAll();

                        // Handled stops the default Tab move. If any lookup above fails, the catch
                        // leaves Tab to the default navigation.
                        e.Handled = true;
                    }
                    catch { }
                }
            };
        }

        private static bool IsFocusingFromProfilesContext(object context)
        {
            return (context is CellularNetworkProfileTransmitterViewModel);
        }

        private static bool IsFocusingFromDefaultProfileContext(object context)
        {
            return (context is CellularNetworkDefaultProfileTransmitterViewModel);
        }
    }
}
