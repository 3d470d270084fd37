/*
 * Attached behavior for ListViews on the users screen that steers keyboard focus between the admin
 * and user lists. Setting Enabled on a ListView hooks two handlers. One sends focus that arrives
 * from a button to the first row of the matching list and selects that user in the UsersViewModel.
 * The other sends an unshifted Tab from the list named adminlistview to the first TextBox of the
 * right column's list. Both find elements by going up to the ancestor named MainElements, and both
 * swallow any exception, which leaves focus where WPF puts it.
 */
using BrabeTia.Desktop.Behaviors;
using System.Windows;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels;
using System.Windows.Controls;
using System.Linq;
using System.Windows.Input;
using GaltaLio.Domain.Users;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using System;
using BrabeTia.Desktop.Controls;

namespace VALNOTEC.Config.Two.Desktop.Behaviors {
    public class UsersListViewBehavior : DependencyObject {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached( "Enabled", typeof( bool ), typeof( UsersListViewBehavior ),
                new UIPropertyMetadata( false, EnabledPropertyChangedCallback )
            );

        public static bool GetEnabled( DependencyObject obj ) => (bool) obj.GetValue( EnabledProperty );

        public static void SetEnabled( DependencyObject obj, bool value ) => obj.SetValue( EnabledProperty, value );

        /// <summary>
        /// Shared by every enabled ListView. It is set just before the handler moves focus itself,
        /// so the PreviewGotKeyboardFocus raised by that move is let through once instead of being
        /// redirected again.
        /// </summary>
        private static bool skipNextFocus = false;

        /// <summary>
        /// Runs on each change of Enabled and ignores elements that are not a ListView.
        /// </summary>
        private static void EnabledPropertyChangedCallback( DependencyObject dependencyObject, DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs ) {
            if( !( dependencyObject is ListView listView ) ) {
                return;
            }

            listView.PreviewGotKeyboardFocus += ( s, e ) => {
                if( skipNextFocus ) {
                    skipNextFocus = false;
                    return;
                }
                
                // Focus is redirected only when it moves into a list row from a Button whose
                // DataContext is a user or admin context. Any other move passes unchanged.
                if( e.NewFocus is ListViewItem ) {
                    if( e.OldFocus is Button addAdminItem ) {
                        var isAdminAdd = IsFocusingFromUserContext( addAdminItem.DataContext );
                        var isUserAdd = IsFocusingFromAdminContext( addAdminItem.DataContext );

                        if( !( isAdminAdd || isUserAdd ) ) {
                            return;
                        }

                        try {

                            var mainElement = listView.VisualParentSearch<FrameworkElement>( "MainElements" );
                            var mainScrollViewer = mainElement.VisualChildrenSearch<ScrollViewer>( false ).First();
                            var vm = mainScrollViewer.DataContext as UsersViewModel;

                            // A user context sets isAdminAdd and so targets the admin list. For
                            // example, from a UserViewModel button: SelectedIndexAdmin becomes 0,
                            // SelectedIndexUser becomes -1, SelectedUser becomes the first admin,
                            // and the first ListView found is focused.
                            var bvms = isAdminAdd ?
                                vm.AdminViewModels.OfType<UserBaseViewModel>() :
                                vm.UserViewModels.OfType<UserBaseViewModel>();

                            // If the target list is empty, nothing changes and the event is not
                            // handled, so focus lands where WPF routed it.
                            if( bvms.Any() ) {
                                vm.SelectedIndexAdmin = isAdminAdd ? 0 : -1;
                                vm.SelectedIndexUser = isAdminAdd ? -1 : 0;
                                vm.SelectedUser = bvms.FirstOrDefault();

                                var control = isAdminAdd ?
                                    mainElement.VisualDownwardSearch<ListView>( true ) :
                                    mainElement.VisualDownwardSearch<ExtendedListView>( false ) as ItemsControl;

                                var listViewItemSecond = control.ItemContainerGenerator.ContainerFromIndex( 0 ) as ListViewItem;
                                skipNextFocus = true;
                                Keyboard.Focus( listViewItemSecond );
                                listViewItemSecond.Focus();
                                listViewItemSecond.ClickElement( e.Source, MouseButton.Left );
                                // Marking the preview handled cancels the original focus change,
                                // so the row focused above keeps focus.
                                e.Handled = true;
                            }
                        } catch {
                            // Failed to focus
                        }
                    }
                }
            };

            listView.PreviewKeyDown += ( s, e ) => {
                // The name match ignores case, and Shift+Tab keeps default navigation.
                if( listView.Name.ToLower() == "adminlistview" ) {
                    if( e.Key == Key.Tab && !e.KeyboardDevice.Modifiers.HasFlag( ModifierKeys.Shift ) ) {


                        var columns = listView.VisualParentSearch<FrameworkElement>( "MainElements" ).VisualChildrenSearch<ContentControl>( false );

                        try {
                            var userRightListView = columns.First( el => el.Name == "UserViewRightColumn" ).VisualDownwardSearch<ListView>();

                            var items = userRightListView.VisualChildrenSearch<ListViewItem>();

                            var textBox = userRightListView.VisualDownwardSearch<TextBox>();

                            Keyboard.ClearFocus();

                            // The TextBox's templated parent gets focus first, then the TextBox
                            // itself. If the TextBox is not hosted in a TextItem, the cast yields
                            // null and the catch ends the attempt.
                            var textItem = textBox.TemplatedParent as TextItem;

                            textItem.Focus();
                            Keyboard.Focus( textItem );

                            textBox.Focus();
                            Keyboard.Focus( textBox );


                            // The caret goes to the start, and any existing text is selected so
                            // typing replaces it.
                            textBox.CaretIndex = 0;

                            if( textBox.Text.Length > 0 ) {
                                textBox.SelectAll();
                            }


                            // Handled stops default navigation from also moving focus on this Tab.
                            e.Handled = true;
                        } catch {
                            // Cannot focus
                        }
                    }
                }
            };
        }

        /// <summary>
        /// True for a UserViewModel, or for a device assignment whose user is not an administrator.
        /// </summary>
        private static bool IsFocusingFromUserContext( object context ) {
            if( context is UserViewModel ) {
                return true;
            }
            
            if( context is UserAssignableDeviceObservable assignables && assignables.User.Category != UserCategoryType.Administrator ) {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Mirror of the check above: true for an AdminViewModel, or for an assignment whose user
        /// is an administrator.
        /// </summary>
        private static bool IsFocusingFromAdminContext( object context ) {
            if( context is AdminViewModel ) {
                return true;
            }

            if( context is UserAssignableDeviceObservable assignables && assignables.User.Category == UserCategoryType.Administrator ) {
                return true;
            }

            return false;
        }
    }
}
