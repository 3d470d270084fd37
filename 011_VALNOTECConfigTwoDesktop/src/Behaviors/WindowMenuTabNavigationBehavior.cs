/*
 * Attached behavior for the main Window that adds keyboard shortcuts for the two menus of its
 * MainView. Ctrl+Tab moves focus and selection to the next eligible item of the left menu, and
 * Ctrl+Shift+Tab moves to the previous one, wrapping at the ends. Mark items get focus but are
 * never selected. Releasing Left Alt moves focus into the right menu's first eligible item, and
 * the next release moves it back to the element focused before; lastFocus holds that element
 * between the two presses.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using BrabeTia.MvvmApp.Models.MenuModels;
using VALNOTEC.Config.Two.Desktop.Views;

namespace VALNOTEC.Config.Two.Desktop.Behaviors {
    public class WindowMenuTabNavigationBehavior : DependencyObject {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached( "Enabled", typeof( bool ), typeof( WindowMenuTabNavigationBehavior ),
                new UIPropertyMetadata( false, EnabledPropertyChangedCallback )
            );

        public static bool GetEnabled( DependencyObject obj ) => (bool) obj.GetValue( EnabledProperty );

        public static void SetEnabled( DependencyObject obj, bool value ) => obj.SetValue( EnabledProperty, value );

        /// <summary>
        /// Element that had focus before Alt moved focus into the right menu. Null means the next
        /// Alt release enters the menu instead of returning. Static, so every enabled window shares
        /// it.
        /// </summary>
        private static IInputElement lastFocus = null;

        private static void EnabledPropertyChangedCallback( DependencyObject dependencyObject, DependencyPropertyChangedEventArgs dependencyPropertyChangedEventArgs ) {
            if( !( dependencyObject is Window window ) ) {
                return;
            }

            window.PreviewKeyDown += ( s, e ) => {
                if( e.Key == Key.Tab && e.KeyboardDevice.Modifiers.HasFlag( ModifierKeys.Control ) ) {
                    var leftMenu = ( window.Content as MainView ).LeftMenuListView;

                    // prevFocus trails the last eligible item before the current one.
                    // nextItemHasFocus turns true once the current item is passed.
                    ListViewItem prevFocus = null;
                    var nextItemHasFocus = false;
                    // An item is eligible only if it has a generated ListViewItem container that
                    // is focusable and a MenuItemBaseModel as data. Example with eligible items A,
                    // B, C and B focused: A becomes prevFocus, B sets the flag, and at C a forward
                    // press focuses C while a backward press focuses A.
                    foreach( var item in leftMenu.Items ) {
                        if( !( leftMenu.ItemContainerGenerator.ContainerFromItem( item ) is ListViewItem listViewItem ) ) {
                            continue;
                        }

                        var menuItemBaseModel = item as MenuItemBaseModel;
                        if( !listViewItem.Focusable || menuItemBaseModel == null ) {
                            continue;
                        }

                        if( nextItemHasFocus ) {
                            if( e.KeyboardDevice.Modifiers.HasFlag( ModifierKeys.Shift ) ) {
                                // Going backward from the first eligible item leaves prevFocus
                                // null, so focus wraps to the container of the last item in Items.
                                if( prevFocus == null ) {
                                    prevFocus = leftMenu.ItemContainerGenerator.ContainerFromItem( leftMenu.Items.OfType<object>().Last() ) as ListViewItem;
                                }
                                prevFocus.Focus();
                                if( ( prevFocus.DataContext as MenuItemBaseModel ).Type != MenuItemType.Mark ) {
                                    prevFocus.IsSelected = true;
                                }
                            } else {
                                listViewItem.Focus();

                                if( menuItemBaseModel.Type != MenuItemType.Mark ) {
                                    listViewItem.IsSelected = true;
                                }
                            }
                            e.Handled = true;
                            return;
                        }

                        // The current item is the selected one while keyboard focus is outside the
                        // menu, and otherwise the focused one.
                        if( listViewItem.IsSelected && !leftMenu.IsKeyboardFocusWithin ) {
                            nextItemHasFocus = true;
                            continue;
                        }

                        if( listViewItem.IsFocused ) {
                            nextItemHasFocus = true;
                            continue;
                        }

                        prevFocus = listViewItem;
                    }

                    // The flag is still set here only when the current item is the last eligible
                    // one. Backward goes to the item before it, and forward wraps to the item at
                    // index 1 of Items. If no item was current, the key is left unhandled for
                    // default processing.
                    if( nextItemHasFocus ) {
                        if( e.KeyboardDevice.Modifiers.HasFlag( ModifierKeys.Shift ) ) {
                            if( prevFocus == null ) {
                                prevFocus = leftMenu.ItemContainerGenerator.ContainerFromItem( leftMenu.Items.OfType<object>().Last() ) as ListViewItem;
                            }

                            prevFocus.Focus();

                            if( ( prevFocus.DataContext as MenuItemBaseModel ).Type != MenuItemType.Mark ) {
                                prevFocus.IsSelected = true;
                            }
                            e.Handled = true;
                            return;
                        }
                        var item = leftMenu.ItemContainerGenerator.ContainerFromItem( leftMenu.Items.OfType<object>().ElementAt( 1 ) ) as ListViewItem;
                        item.Focus();
                        if( ( item.DataContext as MenuItemBaseModel ).Type != MenuItemType.Mark ) {
                            item.IsSelected = true;
                        }
                        e.Handled = true;
                    }
                }
            };

            window.KeyUp += ( s, e ) => {
                // Left Alt arrives as Key.System, with the real key in SystemKey.
                if( e.SystemKey == Key.LeftAlt && e.Key == Key.System ) {
                    var rightMenu = ( window.Content as MainView ).RightMenuListView;

                    // When focus leaves the right menu entirely, the saved element and the
                    // selection are cleared, so the next Alt release enters the menu again.
                    rightMenu.LostKeyboardFocus += ( sss, eee ) => {
                        if( !rightMenu.IsKeyboardFocusWithin ) {
                            lastFocus = null;
                            rightMenu.SelectedItem = null;
                        }
                    };
                    if( lastFocus == null ) {
                        // If focus is already inside the menu, nothing is saved and lastFocus
                        // stays null.
                        if( !rightMenu.IsKeyboardFocusWithin ) {
                            lastFocus = Keyboard.FocusedElement;
                        }
                        // Only the first eligible item gets focus and selection; the return ends
                        // the loop there.
                        foreach( var item in rightMenu.Items ) {
                            if( !( rightMenu.ItemContainerGenerator.ContainerFromItem( item ) is ListViewItem listViewItem ) ) {
                                continue;
                            }

                            var menuItemBaseModel = item as MenuItemBaseModel;
                            if( !listViewItem.Focusable || menuItemBaseModel == null ) {
                                continue;
                            }

                            listViewItem.Focus();

                            listViewItem.IsSelected = true;

                            Keyboard.Focus( listViewItem );

                            // Leaving this item clears the selection, and also clears the saved
                            // element when focus has left the menu.
                            listViewItem.LostKeyboardFocus += ( ss, ee ) => {
                                if( !rightMenu.IsKeyboardFocusWithin ) {
                                    lastFocus = null;
                                }
                                rightMenu.SelectedItem = null;
                            };

                            return;

                        }
                    } else {
                        // On the second release, focus returns to the saved element and both the
                        // saved element and the selection are reset.
                        Keyboard.Focus( lastFocus );
                        lastFocus = null;
                        rightMenu.SelectedItem = null;
                    }
                }
            };
        }
    }
}
