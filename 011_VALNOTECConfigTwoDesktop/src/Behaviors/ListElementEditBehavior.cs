/*
 * Attached behavior for edit buttons inside list rows. A click finds the view model of the
 * enclosing ListView and the data item of the row, then calls the matching edit or navigate
 * command. The view model type picks the branch, and for the SMS settings models the item type
 * picks the command; unmatched combinations do nothing. Any exception thrown while searching or
 * running a command is swallowed, so a click never throws out of the handler.
 */
#region using...

using System;
using System.Windows;
using BrabeTia.Desktop.Behaviors;
using BrabeTia.Desktop.Controls;
using System.Windows.Controls;
using VALNOTEC.Config.Two.Core.Models;
using GaltaLio.Models;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;

#endregion

namespace VALNOTEC.Config.Two.Desktop.Behaviors
{
    public class ListElementEditBehavior : DependencyObject
    {
        public static readonly DependencyProperty EnabledProperty =
            DependencyProperty.RegisterAttached("Enabled", typeof(bool), typeof(ListElementEditBehavior), new UIPropertyMetadata(false, EnabledPropertyChangedCallback));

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
            var button = dependencyObject as Button;

            if (button == null)
                return;

            button.Click += (s, e) =>
            {
                try
                {
                    // If no ListView is found, parentView stays null and none of the branches
                    // below runs.
                    var listView = button.VisualParentSearch<ListView>(exactClass: false);
                    var parentView = listView?.DataContext;

                    // The row item is the DataContext of the nearest ListItemContentControl above
                    // the button, or null when there is none.
                    var itemContainerGridUnderButton = button.VisualParentSearch<BrabeTia.Desktop.Controls.ListItemContentControl>();
                    var selectedItem = itemContainerGridUnderButton?.DataContext;

                    if (parentView is SmsSettingsViewModel context)
                    {
                        if (selectedItem is SmsForwardModel)
                        {
                            // Each SMS item type maps to its own edit command, and the item is
                            // passed untyped.
                            context.EditSmsForwardCommand(selectedItem);
                        }
                        else if (selectedItem is AuthorizedPhoneNumberModel)
                        {
                            context.EditAuthorizedPhoneNumberCommand(selectedItem);
                        }
                        else if (selectedItem is SmsNotificationModel)
                        {
                            context.EditSmsNotificationCommand(selectedItem);
                        }
                        else if (selectedItem is SmsCustomMessageModel)
                        {
                            context.EditSmsMessageCustomCommand(selectedItem);
                        }
                    }
                    else if(parentView is SmsSettingsTransmitterViewModel transContext)
                    {
                        if (selectedItem is SmsForwardModel)
                        {
                            transContext.EditSmsForwardCommand(selectedItem);
                        }
                        else if (selectedItem is AuthorizedPhoneNumberModel)
                        {
                            transContext.EditAuthorizedPhoneNumberCommand(selectedItem);
                        }
                        else if (selectedItem is TransmitterSmsNotificationModel)
                        {
                            transContext.EditSmsNotificationCommand(selectedItem);
                        }
                        else if (selectedItem is SmsCustomMessageModel)
                        {
                            transContext.EditSmsMessageCustomCommand(selectedItem);
                        }
                    }
                    else if (parentView is UserBaseViewModel && selectedItem != null && !(selectedItem is CpxPartitionObservable))
                    {
                        ((UserBaseViewModel)parentView).NavigateConnectedDeviceCommand(selectedItem);
                    }
                    else if (parentView is ConnectionSettingsBaseViewModel)
                    {
                        // Connection and partition rows take their item from the nearest Grid
                        // instead of the row control. A UserBaseViewModel whose item is null or a
                        // CpxPartitionObservable falls through to these later checks. An item that
                        // is not a ConnectionBase reaches EditConnectionCommand as null.
                        selectedItem = button.VisualParentSearch<Grid>()?.DataContext;
                        ((ConnectionSettingsBaseViewModel)parentView).EditConnectionCommand(selectedItem as ConnectionBase);
                    }
                    else if (parentView is IPartitionHolderViewModel)
                    {
                        // For partition holders, the Grid's DataContext is passed as it is, with
                        // no type check.
                        selectedItem = button.VisualParentSearch<Grid>()?.DataContext;
                        ((IPartitionHolderViewModel)parentView).NavigateConnectedPartitionCommand(selectedItem);
                    }
                    else if(parentView is IHasConnectedDevicesViewModel)
                    {
                        ((IHasConnectedDevicesViewModel)parentView).NavigateConnectedDeviceCommand(selectedItem);
                    }

                }
                catch (Exception)
                {
                    // ignore
                }

            };
        }
    }
}
