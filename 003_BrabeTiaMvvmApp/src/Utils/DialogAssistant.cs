/*
 * Builds confirmation dialog view models for a fixed set of situations and shows simple info
 * dialogs. AskUser creates a ConfirmationDialogViewModel through the MvvmCross IoC container. It
 * fills in the result actions, default button, title, message and button labels from the
 * DialogType and an untyped parameter. It returns the view model without showing it, so the caller
 * must still navigate to it. ShowInfoDialog builds an InfoDialogViewModel and navigates to it
 * directly through the navigation service it is given.
 */
using System;
using System.Linq.Expressions;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Resources;
using MvvmCross;
using MvvmCross.Commands;
using MvvmCross.Navigation;
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.Utils
{
    public static class DialogAssistant
    {
        public static ConfirmationDialogViewModel AskUser(DialogType dialogType, object parameter = null, MvxViewModel viewModel = null)
        {
            var vm = Mvx.IoCProvider.IoCConstruct<ConfirmationDialogViewModel>();
            // A null viewModel leaves whatever HostingModel the constructed instance already has,
            // instead of clearing it.
            vm.HostingModel = viewModel ?? vm.HostingModel;

            // A DialogType with no case below gets back the view model with only HostingModel
            // possibly changed. Most cases put three results in Actions, with None in the middle
            // slot, and set either DefaultAction1 or DefaultCancel.
            switch (dialogType)
            {
                case DialogType.RemoveItems:
                    vm.Actions = new []{DialogResult.Ok, DialogResult.None , DialogResult.Cancel};
                    vm.DefaultAction1 = true;

                    // parameter must be a boxed int holding the item count, or the unboxing
                    // throws. A count of 1 gets the single-item title and a null message; any
                    // other count gets the plural title and a message.
                    vm.Title = (int)parameter == 1 ? Resource.RemovalConfirmationSingle : Resource.RemovalConfirmation;
                    // Replace swaps only the literal token {0}, so other braces in the resource
                    // text stay as they are. For example, parameter 3 puts "3" where {0} was.
                    vm.ConfirmationMessage = (int)parameter == 1 ? null : Resource.RemoveElementsConfirmation.Replace("{0}", $"{parameter}");

                    vm.LabelAction1 = Resource.Remove;
                    vm.LabelCancel = Resource.Cancel2;

                    break;
                case DialogType.YesNo:
                    vm.Actions = new []{DialogResult.Yes, DialogResult.None, DialogResult.No};
                    vm.DefaultCancel = true;

                    vm.Title = "Yes?";
                    vm.ConfirmationMessage = "Yes or No?";
                    
                    vm.LabelAction1 = Resource.Yes;
                    vm.LabelCancel = Resource.No1;

                    break;

                case DialogType.DiscardCurrentConfiguration:
                    vm.Actions = new []{ DialogResult.No, DialogResult.None, DialogResult.Cancel };
                    vm.DefaultAction1 = true;

                    vm.Title = Resource.SaveCurrentConfigurationHeader;

                    vm.LabelAction1 = Resource.Continue;
                    vm.LabelCancel = Resource.Cancel2;

                    vm.StaysOnTop = true;

                    break;
                case DialogType.StopEventsListening:
                    vm.Actions = new []{ DialogResult.Stop, DialogResult.None, DialogResult.Cancel };
                    vm.DefaultAction1 = true;

                    vm.Title = Resource.DoYouWantToStopEventsListeningToTheFile;

                    vm.LabelAction1 = Resource.Stop;
                    vm.LabelCancel = Resource.Cancel2;
                    vm.StaysOnTop = true;

                    break;
                case DialogType.ImportedConfiguration:
                    // parameter must be a string array with at least two entries. The as-cast
                    // gives null for any other type, and indexing that null then throws.
                    var strings = parameter as string[];

                    // Both leading slots are None and no LabelAction1 is set, so only the closing
                    // result is configured.
                    vm.Actions = new[] { DialogResult.None, DialogResult.None, DialogResult.Close };
                    vm.DefaultCancel = true;

                    vm.Title = Resource.ImportedConfigurationTemplate.Replace("{0}", strings[0]);
                    // A null second entry leaves the message null. Otherwise the message is the
                    // not-loaded text, a blank line, then the entry.
                    vm.ConfirmationMessage = strings[1] != null ? (Resource.ImportedConfigurationNotLoaded + "\n\n" + strings[1]) : null;

                    vm.LabelCancel = Resource.Close;

                    break;
                case DialogType.FirmwareIncompatibleConfiguration:
                    // parameter must be a string array with at least three entries, which fill
                    // {0}, {1} and {2} in that order. The title text is also copied into
                    // ErrorMessage.
                    strings = parameter as string[];

                    vm.Actions = new []{ DialogResult.Yes, DialogResult.None, DialogResult.Cancel };
                    vm.DefaultCancel = true;

                    vm.Title = Resource.FirmwareOutdated;
                    vm.ConfirmationMessage = Resource.FirmwareCompatibilityTemplate.Replace("{0}", strings[0]).Replace("{1}", strings[1]).Replace("{2}", strings[2]);

                    vm.ErrorMessage = Resource.FirmwareOutdated;
                    vm.LabelAction1 = Resource.ContinueOperationAnyway;
                    vm.LabelCancel = Resource.Cancel1;

                    break;
                case DialogType.FirmwareUpdateIncompatible:
                    // This takes the same three-string parameter as the previous case, but uses
                    // the downgrade template and the not-recommended title.
                    strings = parameter as string[];

                    vm.Actions = new []{ DialogResult.Yes, DialogResult.None, DialogResult.Cancel };
                    vm.DefaultCancel = true;

                    vm.Title = Resource.OperationNotRecommended;
                    vm.ConfirmationMessage = Resource.FirmwareDowngradeTemplate.Replace("{0}", strings[0]).Replace("{1}", strings[1]).Replace("{2}", strings[2]);

                    vm.ErrorMessage = Resource.OperationNotRecommended;
                    vm.LabelAction1 = Resource.ContinueOperationAnyway;
                    vm.LabelCancel = Resource.Cancel1;

                    break;
                case DialogType.RemoveConnectedSmartRules:
                    vm.Actions = new []{ DialogResult.Yes, DialogResult.No};
                    vm.DefaultAction1 = true;

                    // Only the null-ness of parameter matters: any non-null value picks the
                    // partition title, and null picks the input title. This case sets two actions
                    // and no message.
                    vm.Title = parameter != null ? Resource.RemovalConfirmationForRulesBelongToPartition : Resource.RemovalConfirmationForRulesBelongToInput;

                    vm.LabelAction1 = Resource.Yes;
                    vm.LabelCancel = Resource.No1;
                    vm.StaysOnTop = true;

                    break;

                case DialogType.DualSimIncompatible:
                    vm.Actions = new []{ DialogResult.Yes, DialogResult.None, DialogResult.Cancel };
                    vm.DefaultCancel = true;

                    vm.Title = Resource.OperationNotRecommended;
                    vm.ConfirmationMessage = Resource.DeviceCompatibility_LX20_NODUALSIM;

                    vm.ErrorMessage = Resource.OperationNotRecommended;
                    vm.LabelAction1 = Resource.ContinueOperationAnyway;
                    vm.LabelCancel = Resource.Cancel1;

                    break;
                case DialogType.LineRoleChanging:
                    vm.Actions = new []{ DialogResult.Ok, DialogResult.None, DialogResult.Cancel };
                    vm.DefaultAction1 = true;

                    vm.Title = Resource.LineRoleChangeConfirmation;
                    // parameter is interpolated, so any type works and null becomes an empty
                    // string. For example, 5 replaces {0} with "5".
                    vm.ConfirmationMessage = Resource.LineRoleChangeInformation.Replace("{0}", $"{parameter}");

                    vm.LabelAction1 = Resource.Continue;
                    vm.LabelCancel = Resource.Cancel2;

                    vm.StaysOnTop = true;

                    break;
                case DialogType.Ok:
                    // Title and ConfirmationMessage are not set here, so they keep whatever the
                    // constructed view model holds.
                    vm.Actions = new []{ DialogResult.Custom, DialogResult.None, DialogResult.Cancel };
                    vm.DefaultAction1 = true;

                    vm.LabelAction1 = Resource.Ok;
                    vm.LabelCancel = Resource.Cancel2;

                    break;
            }

            return vm;
        }

        /// <summary>
        /// state has three meanings: false (the default) marks an error, null an alert and true an
        /// OK message, so exactly one of the three flags ends up true. For example, null gives
        /// IsAlert true with IsError and IsOk false. The method returns the bool the navigation
        /// call yields.
        /// </summary>
        public static async Task<bool> ShowInfoDialog(IMvxNavigationService navigationService, MvxViewModel hostingModel, string message, string header, bool? state = false, bool displayConnection = true)
        {
            var vm = Mvx.IoCProvider.IoCConstruct<InfoDialogViewModel>();
            vm.Title = header;
            vm.InfoMessage = message;
            vm.IsError = state.HasValue && !state.Value;
            vm.IsAlert = !state.HasValue;
            vm.IsOk = state.HasValue && state.Value;
            vm.DisplayConnectionButton = displayConnection;
            vm.HostingModel = hostingModel;
            return await navigationService.Navigate(vm);
        }
    }
}
