/*
 * Turns MvvmCross navigation requests into dialog or window messages, or into changes to the main
 * view model's single content area. For every request, a view is first created by the view loader.
 * Views whose type carries the dialog or window attribute are announced through the messenger and
 * go no further. An instance request for the main view model goes to the base presenter. Section
 * view models replace the main content and are kept in fields, so later requests for their child
 * view models only change the selection in the kept section. Requests without an instance go to
 * the base presenter, and exceptions are logged and reported as false.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.ViewModels;
using MvvmCross;
using MvvmCross.Exceptions;
using MvvmCross.Platforms.Wpf.Presenters;
using MvvmCross.Platforms.Wpf.Views;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using MvvmCross.Views;
using NLog;

namespace VALNOTEC.Config.Two.Desktop.Presenters
{
    /// <summary>
    /// The section fields below are the state shared between successive Show calls, so a child
    /// request only works after its section request has passed through.
    /// </summary>
    public class Presenter : MvxWpfViewPresenter
    {
        /// <summary>
        /// Created once in the constructor and used only in Show's catch block to record a failed
        /// navigation.
        /// </summary>
        private readonly Logger                   _logger;
        /// <summary>
        /// Set when the main view model's request passes through Show. Every section request writes
        /// its view into this instance's Content, so it must be set before any of them.
        /// </summary>
        private          Core.ViewModels.MainViewModel _mainViewModel;
        /// <summary>
        /// Typed by the interface so it can hold either the dynamic or the transmitter
        /// inputs/outputs view model, whichever was shown last. The three wired transmitter child
        /// requests select inside it.
        /// </summary>
        private IListSelectedItemViewDisplayer                          _inputsOutputsViewModel;
        /// <summary>
        /// Wired and wireless inputs, outputs, keypads, remote controllers and smart tag requests
        /// only set this section's SelectedItem.
        /// </summary>
        private          Core.ViewModels.ZonesAndDevicesViewModel      _zonesAndDevicesViewModel;
        /// <summary>
        /// Admin and user requests set SelectedUser on this section.
        /// </summary>
        private          Core.ViewModels.UsersViewModel                _usersViewModel;
        /// <summary>
        /// Partition requests set SelectedPartition on this section.
        /// </summary>
        private          Core.ViewModels.PartitionsViewModel           _partitionsViewModel;
        /// <summary>
        /// Transmitter partition requests set SelectedPartition on this section.
        /// </summary>
        private          Core.ViewModels.PartitionsTransmitterViewModel _partitionsTransmitterViewModel;
        /// <summary>
        /// Devices and rules view models become this section's SelectedTab, not main content.
        /// </summary>
        private          Core.ViewModels.SmartHomeViewModel            _smartHomeViewModel;
        /// <summary>
        /// Smart device requests set SelectedSmartDevice on this tab.
        /// </summary>
        private          Core.ViewModels.SmartHomeDevicesViewModel    _smartDevicesViewModel;
        private          Core.ViewModels.SmartHomeScenesViewModel     _smartHomeScenesViewModel;
        /// <summary>
        /// Holds the rules tab, and rule requests set its SelectedRule.
        /// </summary>
        private          Core.ViewModels.SmartHomeRulesViewModel      _smartHomeTriggersViewModel;
        /// <summary>
        /// Both the SMS profile request and the default SMS profile request set this section's
        /// SelectedItem.
        /// </summary>
        private          Core.ViewModels.SmsModeProfilesTransmitterViewModel _smsModeProfilesTransmitterViewModel;
        /// <summary>
        /// Both the cellular profile request and the default cellular profile request set this
        /// section's SelectedItem.
        /// </summary>
        private          Core.ViewModels.CellularNetworkProfilesTransmitterViewModel _cellularNetworkProfilesTransmitterViewModel;

        #region Constructor

        /// <summary>
        ///     Construtor.
        /// </summary>
        /// <param name="control"></param>
        public
            Presenter(ContentControl control) : base(control)
        {
            //--- Configurar logger.
            _logger = LogManager.GetCurrentClassLogger();
        }

        #endregion
        #region Public methods

        /// <summary>
        ///     Exibe uma requisição.
        /// </summary>
        /// <param name="request"></param>
        public override Task<bool> Show(MvxViewModelRequest request)
        {
            // Any exception below is caught, logged and turned into a false result. This includes
            // a NullReferenceException from a child request that arrives while its section field
            // is still null.
            try
            {
                // The view is built before any branching, so every request creates one, even when
                // only a selection changes and the view is then left unused.
                var view = Mvx.IoCProvider.Resolve<IMvxWpfViewLoader>().CreateView(request);

                // Present awaits only tasks that are already complete, so it finishes
                // synchronously and reading Result returns at once. True means the view went out
                // as a dialog or window message.
                if (Present(view).Result)
                    return Task.FromResult(true);

                // Only instance requests carry a view model object to test. The chain below
                // matches it by runtime type, and the first match wins.
                if (request is MvxViewModelInstanceRequest instanceRequest)
                {
                    // This request must come before any section request, because every later
                    // branch writes into _mainViewModel or into a section field that depends on
                    // it.
                    if (instanceRequest.ViewModelInstance is Core.ViewModels.MainViewModel mainViewModel)
                    {
                        _mainViewModel = mainViewModel;

                        //--- Retirar a view do ecrã de apresentação
                        switch (view)
                        {
                            // The MainView built above is disposed and not shown here, and the
                            // request is then passed on to the base presenter.
                            case Views.MainView mainView:

                                mainView.Dispose();

                                break;
                        }

                        // The start-view message is published before the base presenter is given
                        // the request.
                        Mvx.IoCProvider.Resolve<IMvxMessenger>().Publish(new Core.Messages.StartViewInitializedMessage(this));

                        return base.Show(request);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.ZonesAndDevicesViewModel zonesViewModel)
                    {
                        // A section request swaps the main content for its view and keeps the view
                        // model for later child requests. For example, ZonesAndDevices followed by
                        // WiredInput puts the zones view in Content and then sets its SelectedItem
                        // to the wired input, leaving Content as it was.
                        _mainViewModel.Content = view;
                        _zonesAndDevicesViewModel = zonesViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.WiredInputViewModel wiredInput)
                    {
                        // The child's newly built view is not placed anywhere, and only the
                        // section's selection changes.
                        _zonesAndDevicesViewModel.SelectedItem = wiredInput;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.WiredOutputViewModel wiredOutput)
                    {
                        _zonesAndDevicesViewModel.SelectedItem = wiredOutput;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.WirelessInputViewModel wiressInput)
                    {
                        _zonesAndDevicesViewModel.SelectedItem = wiressInput;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.WirelessKeypadViewModel wiressKeypad)
                    {
                        _zonesAndDevicesViewModel.SelectedItem = wiressKeypad;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.WirelessOutputViewModel wiressOutput)
                    {
                        _zonesAndDevicesViewModel.SelectedItem = wiressOutput;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.RemoteControllerViewModel remoteControll)
                    {
                        _zonesAndDevicesViewModel.SelectedItem = remoteControll;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.SmartTagPastilleViewModel smartTagPastille)
                    {
                        _zonesAndDevicesViewModel.SelectedItem = smartTagPastille;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.PartitionsViewModel partitionsViewModel)
                    {
                        _mainViewModel.Content = view;
                        _partitionsViewModel = partitionsViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.PartitionViewModel partitionViewModel)
                    {
                        // As with the zone children, a partition request changes only the kept
                        // section's selection.
                        _partitionsViewModel.SelectedPartition = partitionViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.UsersViewModel usersViewModel)
                    {
                        _mainViewModel.Content = view;
                        _usersViewModel = usersViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.AdminViewModel adminViewModel)
                    {
                        _usersViewModel.SelectedUser = adminViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.UserViewModel userViewModel)
                    {
                        _usersViewModel.SelectedUser = userViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.SmartHomeViewModel smartHomeViewModel)
                    {
                        _mainViewModel.Content = view;
                        _smartHomeViewModel = smartHomeViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.SmartHomeDevicesViewModel smartDevicesViewModel)
                    {
                        // Devices and rules are tabs of the smart home section, so they set
                        // SelectedTab and are also kept for their own child requests.
                        _smartHomeViewModel.SelectedTab = smartDevicesViewModel;
                        _smartDevicesViewModel = smartDevicesViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.SmartDeviceViewModel smartViewModel)
                    {
                        // This fails if the devices tab has not been shown first, because
                        // _smartDevicesViewModel would still be null.
                        _smartDevicesViewModel.SelectedSmartDevice = smartViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.SmartHomeRulesViewModel smartHomeTriggersViewModel)
                    {
                        _smartHomeTriggersViewModel = smartHomeTriggersViewModel;
                        _smartHomeViewModel.SelectedTab = smartHomeTriggersViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.SmartHomeRuleViewModel smartHomeRuleViewModel)
                    {
                        _smartHomeTriggersViewModel.SelectedRule = smartHomeRuleViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.PartitionsTransmitterViewModel partitionsTransmitterViewModel)
                    {
                        _mainViewModel.Content = view;
                        _partitionsTransmitterViewModel = partitionsTransmitterViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.PartitionTransmitterViewModel partitionTransmitterViewModel)
                    {
                        _partitionsTransmitterViewModel.SelectedPartition = partitionTransmitterViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.InputsOutputsDynamicViewModel inputOutputDynamicViewModel)
                    {
                        _mainViewModel.Content = view;
                        // Both inputs/outputs sections share one field, so the wired transmitter
                        // children below select inside whichever of the two was shown most
                        // recently.
                        _inputsOutputsViewModel = inputOutputDynamicViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.InputsOutputsTransmitterViewModel inputOutputTransmitterViewModel)
                    {
                        _mainViewModel.Content = view;
                        _inputsOutputsViewModel = inputOutputTransmitterViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.WiredInputOutputTransmitterViewModel wiredInputOutputTransmitterViewModel)
                    {
                        _inputsOutputsViewModel.SelectedItem = wiredInputOutputTransmitterViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.WiredInputTransmitterViewModel wiredInputTransmitter)
                    {
                        _inputsOutputsViewModel.SelectedItem = wiredInputTransmitter;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.WiredOutputTransmitterViewModel wiredOutputTransmitter)
                    {
                        _inputsOutputsViewModel.SelectedItem = wiredOutputTransmitter;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.SmsModeProfilesTransmitterViewModel smsModeProfilesTransmitterViewModel)
                    {
                        _mainViewModel.Content = view;
                        _smsModeProfilesTransmitterViewModel = smsModeProfilesTransmitterViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.SmsModeProfileTransmitterViewModel smsModeProfileTransmitter)
                    {
                        // The default profile below targets the same SelectedItem, so the last of
                        // the two requests decides the selection.
                        _smsModeProfilesTransmitterViewModel.SelectedItem = smsModeProfileTransmitter;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.SmsModeDefaultProfileTransmitterViewModel smsModeDefaultProfileTransmitter)
                    {
                        _smsModeProfilesTransmitterViewModel.SelectedItem = smsModeDefaultProfileTransmitter;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.CellularNetworkProfilesTransmitterViewModel cellularNetworkProfilesTransmitterViewModel)
                    {
                        _mainViewModel.Content = view;
                        _cellularNetworkProfilesTransmitterViewModel = cellularNetworkProfilesTransmitterViewModel;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.CellularNetworkProfileTransmitterViewModel cellularNetworkProfileTransmitter)
                    {
                        _cellularNetworkProfilesTransmitterViewModel.SelectedItem = cellularNetworkProfileTransmitter;
                        return Task.FromResult(true);
                    }
                    else if (instanceRequest.ViewModelInstance is Core.ViewModels.CellularNetworkDefaultProfileTransmitterViewModel CellularNetworkDefaultProfileTransmitter)
                    {
                        _cellularNetworkProfilesTransmitterViewModel.SelectedItem = CellularNetworkDefaultProfileTransmitter;
                        return Task.FromResult(true);
                    }
                    else
                    {
                        // Any other instance view model, with no section logic, simply replaces
                        // the main content.
                        _mainViewModel.Content = view;
                        return Task.FromResult(true);
                    }
                }
                else
                {
                    //--- Retirar a view do ecrã de apresentação
                    switch (view)
                    {
                        // For requests without an instance, a view that is an MvxWpfView is
                        // disposed here, and the base presenter handles the request.
                        case MvxWpfView mainView:

                            mainView.Dispose();

                            break;
                    }

                    return base.Show(request);
                }

            }
            catch (Exception e)
            {
                // The log line names the requested view model type and includes the exception's
                // long string form from the ToLongString extension.
                _logger.Error("Error seen during navigation request to " + request.ViewModelType.Name + " - error " + e.ToLongString());
            }

            // Reached only after an exception, because every other path returns inside the try.
            return Task.FromResult(false);
        }

        /// <summary>
        /// Uses the attributes on the view's runtime type, inherited ones included, to decide
        /// whether the view is shown outside the main content area.
        /// </summary>
        private async Task<bool> Present(FrameworkElement frameworkElement)
        {
            var messenger = Mvx.IoCProvider.Resolve<IMvxMessenger>();

            // The dialog attribute is tested before the window attribute, so a view type marked
            // with both is always shown as a dialog.
            if (frameworkElement.GetType().GetCustomAttributes(typeof(Core.Attributes.DialogAttribute), true).FirstOrDefault() is Core.Attributes.DialogAttribute)
            {
                // Each of these three values comes from an as-cast, so a view lacking an interface
                // passes null for that part of the message instead of failing.
                var viewModel      = (frameworkElement as Views.DialogViews.IHostableDialog)?.HostingModel;
                var view           = frameworkElement as IMvxView;
                var mvxDialogModel = frameworkElement?.DataContext as IDialogWindow;

                // The dialog message carries the view, the hosting model of an IHostableDialog and
                // the DataContext when it implements IDialogWindow.
                messenger.Publish(new ShowDialogMessage(this, view, viewModel, mvxDialogModel));

                return await Task.FromResult(true);
            }

            // Constructing ShowWindowMessage also adds the element to
            // MainWindowHelper.OpenWindows, before any subscriber receives it.
            if (frameworkElement.GetType().GetCustomAttributes(typeof(Core.Attributes.WindowAttribute), true).FirstOrDefault() is Core.Attributes.WindowAttribute)
            {
                //--- O ecrã será mostrado num ecrã normal, i.e., em modo não bloqueante e sem transparência.
                messenger.Publish(new Messages.ShowWindowMessage(this, frameworkElement));

                return await Task.FromResult(true);
            }

            // A false result lets Show continue with its own type-based handling of the request.
            return await Task.FromResult(false);
        }

        #endregion
    }
}
