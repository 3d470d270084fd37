/*
 * Keeps a sorted list of per-device smart-home view models that mirrors the data context's smart
 * devices, and drives the commands that change the devices on the connected unit. A
 * new-configuration message rebuilds the list: Clear disposes the old entries, Initialize picks a
 * view model type per device class, sorts the list by node and selects an entry. Remove, reset,
 * refresh, pair and unpair run the same path: connection and port checks, then a
 * SmartDeviceChangeDialogViewModel that returns the unit's new device list. UpdateSmartDevices
 * then replaces the context list and rebuilds, and RemoveConnectedDevices handles rules that point
 * at devices that are gone. UpdateContext writes the list back into a CPX device's configuration.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Services;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Tcl.Domain.Scenes;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.Messages.SmartHome;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;
using MvvmCross.ViewModels;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using System.Threading.Tasks;
using System.Windows.Input;
using Resource = GaltaLio.Resources.Resource;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartHomeDevicesViewModel : BaseViewModel, IAddRemoveModel, IListItemSelector, IContextUpdater, ISearchResultTabViewModel
    {
        #region Commands
        /// <summary>
        /// Device whose detail view is open. It is set apart from the index because multi-selection
        /// clears it while the index stays.
        /// </summary>
        private SmartDeviceViewModel _selectedSmartDevice;
        public SmartDeviceViewModel SelectedSmartDevice
        {
            get { return _selectedSmartDevice; }
            set { SetProperty(ref _selectedSmartDevice, value); }
        }

        private int _selectedIndexSmartDevice;
        public int SelectedIndexSmartDevice
        {
            get { return _selectedIndexSmartDevice; }
            // Each index change is also copied to SavedIndex. That includes -1 for no selection.
            set
            {
                SavedIndex = value;
                SetProperty(ref _selectedIndexSmartDevice, value);
            }
        }
        #endregion


        #region Properties
        private ObservableCollection<SmartDeviceViewModel> _smartDeviceViewModels;
        public ObservableCollection<SmartDeviceViewModel> SmartDeviceViewModels
        {
            get { return _smartDeviceViewModels; }
            set { SetProperty(ref _smartDeviceViewModels, value); }
        }

        public bool AddedItem { get; set; }

        public bool RemovedItem { get; set; }
        public int SavedIndex { get; set; }

        public bool IsMultiList { get; set; }

        public override string Title { get => Resource.Devices.ToUpper(); }
        public string HeaderText
        {
            // Shows the listed count against the count the device reports, for example "Devices
            // 3/8", with two spaces after the label.
            get { return string.Format("{0}  {1}/{2}", Resource.Devices, SmartDeviceViewModels.Count, _context.ObservableDevice.Counts.SmartDevices); }
        }

        public BaseViewModel MainModel { get; set; }
        /// <summary>
        /// Returns this view model itself, so search results can point back to this tab.
        /// </summary>
        public BaseViewModel TabModel => this;
        #endregion




        /// <summary>
        /// Source of the observable device, whose SmartDevices collection is the model this list
        /// mirrors and that every rebuild reads.
        /// </summary>
        private readonly GaltaLio.DataContext.IDataContext _context;
        private readonly GaltaLio.Services.IMemoryMapService _memoryMapService;
        private readonly IAppConfigurationService _appConfigurationService;
        private readonly ISerialPortChecker _serialPortChecker;

        /// <summary>
        /// Starts with no selection (-1) and an empty list. Configuration changes are handled on
        /// the main thread because they replace the bound collection; search and remove messages
        /// run on the publisher's thread.
        /// </summary>
        public SmartHomeDevicesViewModel(GaltaLio.DataContext.IDataContext context, GaltaLio.Services.IMemoryMapService memoryMapService, ISerialPortChecker serialPortChecker,
             IAppConfigurationService appConfigurationService)
        {
            _context = context;
            _memoryMapService = memoryMapService;
            _serialPortChecker = serialPortChecker;
            _appConfigurationService = appConfigurationService;
            _selectedIndexSmartDevice = -1;
            Title = Resource.SmartHome;
            CreateObservableCollections();
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<RemoveSmartDeviceMessage>(Remove));
        }

        /// <summary>
        /// SingleOrDefault throws if more than one view model wraps the same device. The caller's
        /// RemovedAction runs only when the removal was confirmed and completed.
        /// </summary>
        private async void Remove(RemoveSmartDeviceMessage message)
        {
            // If no view model matches, nothing is removed.
            var model = SmartDeviceViewModels.SingleOrDefault(e => e.SmartDevice.Equals(message.SmartDevice));
            if (model == null)
                return;
            if (await RemoveElementsCommand(new object[] { model }))
                message.RemovedAction.Invoke();

        }

        /// <summary>
        /// A view model not in the list gives an IndexOf of -1, which clears the selected index.
        /// </summary>
        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            if (viewModel is SmartDeviceViewModel smartDeviceViewModel)
            {
                int index = SmartDeviceViewModels.IndexOf(smartDeviceViewModel);
                SelectedIndexSmartDevice = index;
            }
        }

        public void SelectListItem(object item)
        {
            // Anything other than a device view model, null included, is ignored.
            if (item is SmartDeviceViewModel viewModel)
            {
                ChangeSelectedItem(viewModel);
            }
        }

        /// <summary>
        /// The base class is disposed first, then each child view model in the current list.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            foreach (SmartDeviceViewModel item in SmartDeviceViewModels)
            {
                item.Dispose();
            }
        }

        private void CreateObservableCollections()
        {
            SmartDeviceViewModels = new ObservableCollection<SmartDeviceViewModel>();
            // Each new collection instance needs its own handler, because the bound header depends
            // on these notifications.
            SmartDeviceViewModels.CollectionChanged += SmartDeviceViewModels_CollectionChanged;
        }

        private void SmartDeviceViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Raising both properties refreshes the bound list and the count in HeaderText.
            // Passing null sender and arguments, as the command methods do, is enough to force
            // that refresh.
            RaisePropertyChanged(() => SmartDeviceViewModels);
            RaisePropertyChanged(() => HeaderText);
        }

        /// <summary>
        /// Accepts an observable device, a single view model, or a list of selected items. Anything
        /// else falls into the default branch, where the IList cast throws.
        /// </summary>
        public async void SetContentCommand(object input)
        {
            if (input == null)
            {
                return;
            }
            switch (input)
            {
                case SmartDeviceObservable smartDeviceObservable:
                    // The match compares each view model's SmartDevice with the observable passed
                    // in. An observable with no view model is ignored.
                    SmartDeviceViewModel viewModelModel = SmartDeviceViewModels.SingleOrDefault(s => s.SmartDevice.Equals(input));
                    if (viewModelModel == null)
                    {
                        return;
                    }
                    SelectedIndexSmartDevice = SmartDeviceViewModels.IndexOf(viewModelModel);
                    SelectedSmartDevice = viewModelModel;
                    viewModelModel.ViewAppearing();
                    await _navigationService.Navigate(viewModelModel);
                    break;
                case SmartDeviceViewModel smartDeviceViewModel:
                    SelectedIndexSmartDevice = SmartDeviceViewModels.IndexOf(smartDeviceViewModel);
                    SelectedSmartDevice = smartDeviceViewModel;
                    smartDeviceViewModel.ViewAppearing();
                    await _navigationService.Navigate(smartDeviceViewModel);
                    break;
                default:
                    // Every element must be a BaseViewModel, otherwise Cast throws while it
                    // enumerates. A selection of two or more items clears the detail view.
                    var _tempItems = ((IList)input).Cast<BaseViewModel>();
                    if (_tempItems.Any())
                    {
                        if (_tempItems.Count() > 1)
                        {
                            SelectedSmartDevice = null;
                        }
                        else
                        {
                            // A single selected item is opened without updating
                            // SelectedIndexSmartDevice or SelectedSmartDevice.
                            if (_tempItems.ElementAt(0) is SmartDeviceViewModel model)
                            {
                                model.ViewAppearing();
                                await _navigationService.Navigate(model);
                            }
                        }
                    }
                    else
                    {
                        SelectedSmartDevice = null;
                    }
                    break;
            }
        }

        public override void ViewAppearing()
        {

            // RemovedItem is set on every call, even when the list is empty.
            RemovedItem = true;
            if (SmartDeviceViewModels.Count > 0)
            {
                // With items but no index, the first entry is chosen. An existing index is kept,
                // and if it is past the end the indexer throws.
                if (SelectedIndexSmartDevice == -1)
                {
                    SelectedIndexSmartDevice = 0;
                }

                if (SelectedSmartDevice == null)
                {
                    // Only opens a device when none is selected yet. A device that is already
                    // selected is not refreshed again.
                    SelectedSmartDevice = SmartDeviceViewModels[SelectedIndexSmartDevice];
                    SelectedSmartDevice?.ViewAppearing();
                }
            }
        }

        public void Clear()
        {
            // Children are disposed before the collection is replaced, so no disposed view model
            // stays in the bound list.
            foreach (var model in SmartDeviceViewModels)
            {
                model.Dispose();
            }

            CreateObservableCollections();
            SelectedIndexSmartDevice = -1;
            SelectedSmartDevice = null;
            // Notifies listeners that the set of smart devices changed after every clear,
            // including the clear at the start of each rebuild.
            _messenger.Publish(new PartitionsChangedMessage(this));
        }
        private void UpdateSortedCollection()
        {
            // Sorts ascending by the device node. OrderBy is stable, so devices with the same node
            // keep their list order.
            var _unsortedObservable = SmartDeviceViewModels.OrderBy(d => d.SmartDevice.Node);
            var _tempObservable = new ObservableCollection<SmartDeviceViewModel>();
            foreach (var item in _unsortedObservable)
            {
                _tempObservable.Add(item);
            }
            // Assigning a new instance raises a change for SmartDeviceViewModels, so bindings pick
            // up the sorted list. The handler then has to be attached again.
            SmartDeviceViewModels = new ObservableCollection<SmartDeviceViewModel>(_tempObservable);
            SmartDeviceViewModels.CollectionChanged += SmartDeviceViewModels_CollectionChanged;
        }

        private void Search(SearchMessage message)
        {
            // One group per search covers all devices. It is added to the message even when no
            // device matched.
            var group = new SearchedElementsGroup
            {
                Header = Resource.SmartHome + ": " + Resource.SmartDevices
            };
            foreach (var item in SmartDeviceViewModels)
            {
                item.Search(this, message, group);
            }

            // The group list on the message collects results from every subscriber to the same
            // SearchMessage.
            message.SearchElementsGroups.Add(group);
        }

        /// <summary>
        /// The message is never read, so UpdateSmartDevices can call this with null to rebuild from
        /// the context.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            Clear();
            foreach (var item in _context.ObservableDevice.SmartDevices)
            {
                // The as cast gives null for a device that is not a SmartDeviceObservable, and
                // that null is what the new view model is initialized with.
                var smartDevice = item as SmartDeviceObservable;
                SmartDeviceViewModel deviceViewModel;
                // Each known class gets its specialised view model from the IoC container. Unknown
                // and any class not listed here fall back to the base SmartDeviceViewModel.
                switch (item.Class)
                {
                    case SmartDeviceClass.Thermostat:
                        deviceViewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceThermostatViewModel>();
                        break;
                    case SmartDeviceClass.Wallplug:
                        deviceViewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceWallplugViewModel>();
                        break;
                    case SmartDeviceClass.Dimmer:
                        deviceViewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceDimmerViewModel>();
                        break;
                    case SmartDeviceClass.DoorWindow:
                        deviceViewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceDoorWindowViewModel>();
                        break;
                    case SmartDeviceClass.PIR:
                        deviceViewModel = Mvx.IoCProvider.IoCConstruct<SmartDevicePIRViewModel>();
                        break;
                    case SmartDeviceClass.Unknown:
                    default:
                        deviceViewModel = Mvx.IoCProvider.IoCConstruct<SmartDeviceViewModel>();
                        break;
                }

                deviceViewModel.Initialize(smartDevice);
                SmartDeviceViewModels.Add(deviceViewModel);
            }

            // The sort runs after all adds, and ViewAppearing then selects index 0 because Clear
            // reset the index to -1.
            UpdateSortedCollection();
            ViewAppearing();
        }
        /// <summary>
        /// Returns false when the OSM connection is active, when the input is null, when the user
        /// cancels, or when the port is busy. It returns true once the device dialog and rule check
        /// have run. Elements that are not SmartDeviceViewModel make Cast throw.
        /// </summary>
        public async Task<bool> RemoveElementsCommand(object elements)
        {
            if (CheckForOSMConnection())
            {
                return false;
            }

            if (elements == null)
                return false;
            var modelsCollection = ((IEnumerable)elements).Cast<SmartDeviceViewModel>().ToArray();
            List<int> devicesToRemove = new List<int>();
            if (modelsCollection.Length > 0)
            {
                // The confirmation text is built from how many items are to be removed.
                ConfirmationDialogViewModel dialogViewModel = DialogAssistant.AskUser(DialogType.RemoveItems, modelsCollection.Length);
                DialogResult dialogResult = await _navigationService.Navigate<DialogResult>(dialogViewModel);
                if (dialogResult == DialogResult.Cancel)
                {
                    return false;
                }

                // After the loop this holds the position the last removed item had just before its
                // own removal.
                var selectedIndex = SelectedIndexSmartDevice;
                foreach (SmartDeviceViewModel model in modelsCollection)
                {
                    selectedIndex = SmartDeviceViewModels.IndexOf(model);
                    // The offset node value of each device is collected here and handed to the
                    // device dialog as its removal list.
                    devicesToRemove.Add(model.SmartDevice.BaseDevice.Node + 10000);
                    model.Dispose();
                    SmartDeviceViewModels.Remove(model);
                    // The device is removed from the context as well, so HeaderText and later
                    // rebuilds no longer count it.
                    _context.ObservableDevice.SmartDevices.Remove(model.SmartDevice);
                }

                RemovedItem = true;
                UpdateSortedCollection();


                if (_smartDeviceViewModels.Count > 0)
                {
                    // Keeps the selection next to the removed item. For example, removing index 3
                    // from four items leaves a count of 3, which equals 3, so the selection moves
                    // to index 2.
                    if (_smartDeviceViewModels.Count == selectedIndex)
                    {
                        selectedIndex -= 1;
                    }

                    SelectedIndexSmartDevice = selectedIndex;
                }
                else
                {
                    SelectedIndexSmartDevice = -1;
                    SelectedSmartDevice = null;
                }
            }


            // An empty element list skips the confirmation dialog and still reaches this check.
            // The device dialog then opens with an empty removal list.
            if (!IsPortAvilibility())
            {
                return false;
            }

            SmartDeviceChangeDialogViewModel viewModelDialog = Mvx.IoCProvider.IoCConstruct<SmartDeviceChangeDialogViewModel>();
            viewModelDialog.Prepare(ConnectionTaskType.RemoveDevices);
            viewModelDialog.DevicesToRemove = devicesToRemove;

            // The dialog returns the unit's device list after the operation. UpdateSmartDevices
            // ignores a null result, which leaves the local removals in place.
            var newSmartDevices = await _navigationService.Navigate<ICollection<SmartDevice>>(viewModelDialog);
            UpdateSmartDevices(newSmartDevices);
            // A rebuild may not change the collection instance that is bound, so this forces the
            // list and header to refresh.
            SmartDeviceViewModels_CollectionChanged(null, null);

            // CHECK RULES
            var rulesWithMissingDevices = SmartHomeHelper.FindAllRulesWithMissingDevices(_context.CpxObservableDevice.SmartHomeConfiguration.Rules, modelsCollection.Select(m => m.SmartDevice), newSmartDevices, out var missingDevicesNodes);
            // The removed devices and the returned list are compared to find rules that reference
            // nodes which are now missing.
            await RemoveConnectedDevices(rulesWithMissingDevices, missingDevicesNodes);
            return true;
        }

        /// <summary>
        /// Does nothing unless at least one rule and at least one missing node were found. On that
        /// early return the helper's shared lists are not cleared.
        /// </summary>
        private async Task RemoveConnectedDevices(IList<ITclRule> rulesToModify, IList<int> nodes)
        {
            if (!rulesToModify.Any() || !nodes.Any())
            {
                return;
            }
            var dialogViewModel = DialogAssistant.AskUser(DialogType.YesNo);
            dialogViewModel.Title = Resource.SmartHomeConfiguration;
            dialogViewModel.ConfirmationMessage = Resource.CompletelyRemoveRulesWithMissingDevices;
            var dialogResult = await _navigationService.Navigate<DialogResult>(dialogViewModel);

            // Only Yes removes the affected rules completely. No or any other result only strips
            // the missing device references from them.
            var removeFully = dialogResult == DialogResult.Yes;
            var message = new SmartConfigurationRemoveMissingDevicesMessage(this, rulesToModify, nodes, _context, removeFully);
            if (nodes.Any())
            {
                // Subscribers edit the rules from the message. The short delay runs before the
                // summary dialog opens.
                _messenger.Publish(message);
                await Task.Delay(100);
                // The resource template gets the node count for {0}, the rule count for {1}, and
                // has escaped "\n" sequences turned into real line breaks. For example, 2 nodes
                // and 1 rule give a text with 2 and 1 filled in.
                var messageText = Resource.SmartHomeDevicesReferencesRemovedFromRules.Replace("{0}", $"{nodes.Count}")
                    .Replace("{1}", $"{rulesToModify.Count}")
                    .Replace("\\n", "\n");
                if (removeFully)
                {
                    messageText = Resource.RulesRemovedTemplate.Replace("{0}", $"{rulesToModify.Count}");
                }

                await DialogAssistant.ShowInfoDialog(_navigationService, null, messageText, Resource.ReferencesRemoved);
            }

            // The helper keeps these results in shared lists, so they are emptied after use to
            // keep the next check from seeing stale entries.
            SmartHomeHelper.EmptyRules.Clear();
            SmartHomeHelper.RulesWithMissingDevices.Clear();
            SmartHomeHelper.ScenesWithMissingDevices.Clear();


        }

        public async void ResetSmartModuleCommand()
        {
            if (CheckForOSMConnection())
            {
                return;
            }
            // Every current device is copied before the reset, because after it the list is
            // rebuilt and all of these count as removed for the rule check.
            List<ISmartDevice> removedDevices = _context.ObservableDevice.SmartDevices.ToList();
            var dialogViewModel = DialogAssistant.AskUser(DialogType.YesNo);
            dialogViewModel.Title = Resource.ResetSmartModule;
            dialogViewModel.ConfirmationMessage = Resource.SmartModuleResetWarning;
            DialogResult dialogResult = await _navigationService.Navigate<DialogResult>(dialogViewModel);
            // Only an explicit no stops the reset.
            if (dialogResult == DialogResult.No)
            {
                return;
            }

            // The port check runs after the confirmation, so the user is asked before a busy port
            // is reported.
            if (!IsPortAvilibility())
            {
                return;
            }

            SmartDeviceChangeDialogViewModel viewModelDialog = Mvx.IoCProvider.IoCConstruct<SmartDeviceChangeDialogViewModel>();

            viewModelDialog.Prepare(ConnectionTaskType.RemoveDevices);
            // A null removal list is what tells the dialog to remove every device, which is what a
            // module reset does here.
            viewModelDialog.DevicesToRemove = null;


            ICollection<SmartDevice> newSmartDevices = await _navigationService.Navigate<ICollection<SmartDevice>>(viewModelDialog);
            // When navigation returns null, the list the dialog stored on its NewSmartDevices
            // property is used instead. If both are null the device list stays as it was, but the
            // rule check still runs.
            if (newSmartDevices == null)
            {
                newSmartDevices = viewModelDialog.NewSmartDevices;
            }
            UpdateSmartDevices(newSmartDevices);
            SmartDeviceViewModels_CollectionChanged(null, null);

            // CHECK RULES
            var rulesWithMissingDevices = SmartHomeHelper.FindAllRulesWithMissingDevices(_context.CpxObservableDevice.SmartHomeConfiguration.Rules, removedDevices, newSmartDevices, out var missingDevicesNodes);

            await RemoveConnectedDevices(rulesWithMissingDevices, missingDevicesNodes);

        }

        /// <summary>
        /// Refresh skips the OSM check that the other device commands make. It only requires the
        /// configuration port to be free.
        /// </summary>
        public async void RefreshDeviceCommand()
        {
            if (!IsPortAvilibility())
            {
                return;
            }
            // A snapshot taken before the refresh, so devices that are gone afterwards can be
            // found in the rule check.
            List<ISmartDevice> removedDevices = _context.ObservableDevice.SmartDevices.ToList();
            SmartDeviceChangeDialogViewModel viewModelDialog = Mvx.IoCProvider.IoCConstruct<SmartDeviceChangeDialogViewModel>();

            viewModelDialog.Prepare(ConnectionTaskType.RefreshSmart);
            viewModelDialog.ControlMode = SnapL_ControlPanelMode.Normal;

            ICollection<SmartDevice> newSmartDevices = await _navigationService.Navigate<ICollection<SmartDevice>>(viewModelDialog);
            if (newSmartDevices == null)
            {
                newSmartDevices = viewModelDialog.NewSmartDevices;
            }
            // If neither navigation nor the dialog produced a list, this is treated as cancelled.
            // A snackbar alert is shown and nothing is rebuilt.
            if (newSmartDevices == null)
            {
                _messenger.Publish(new SnackBarMessage(this,
                                             GaltaLio.Factories.SnackBarMessageFactory.AlertMessage(Resource.OperationWasCancelled)));
                return;
            }
            UpdateSmartDevices(newSmartDevices);
            SmartDeviceViewModels_CollectionChanged(null, null);

            // CHECK RULES
            var rulesWithMissingDevices = SmartHomeHelper.FindAllRulesWithMissingDevices(_context.CpxObservableDevice.SmartHomeConfiguration.Rules, removedDevices, newSmartDevices, out var missingDevicesNodes);

            await RemoveConnectedDevices(rulesWithMissingDevices, missingDevicesNodes);
        }


        /// <summary>
        /// The Task is awaited inside an async void, so an exception thrown here cannot be observed
        /// by the caller.
        /// </summary>
        public async void UnpairDeviceCommand()
        {
            await StartPairUnpair(SnapL_ControlPanelMode.UnpairSmart);
        }

        public async void PairDeviceCommand()
        {
            await StartPairUnpair(SnapL_ControlPanelMode.PairSmart);
        }
        /// <summary>
        /// Returns false only when the connection or port check blocks the operation. A cancelled
        /// dialog still returns true, after the alert snackbar.
        /// </summary>
        private async Task<bool> StartPairUnpair(SnapL_ControlPanelMode mode)
        {
            if (CheckForOSMConnection() || !IsPortAvilibility())
            {
                return false;
            }

            SmartDeviceChangeDialogViewModel viewModelDialog = Mvx.IoCProvider.IoCConstruct<SmartDeviceChangeDialogViewModel>();

            viewModelDialog.Prepare(ConnectionTaskType.PairUnpairSmart);
            viewModelDialog.ControlMode = mode;

            ICollection<SmartDevice> newSmartDevices = await _navigationService.Navigate<ICollection<SmartDevice>>(viewModelDialog);
            if (newSmartDevices == null)
            {
                newSmartDevices = viewModelDialog.NewSmartDevices;
            }
            UpdateSmartDevices(newSmartDevices);
            SmartDeviceViewModels_CollectionChanged(null, null);
            // Counts as success when the dialog reports a changed device id, or when it returns an
            // empty list, which is how an unpair that leaves no devices shows up.
            if (viewModelDialog.ChangedDeviceId != 0 ||
                newSmartDevices != null && newSmartDevices.Count == 0)
            {
                string correctMessage = mode == SnapL_ControlPanelMode.PairSmart ? Resource.CorrectlyPairedDevice : Resource.CorretlyUnpairedDevice;
                _messenger.Publish(new SnackBarMessage(this,
                                             GaltaLio.Factories.SnackBarMessageFactory.CorrectMessage(correctMessage)));
                // The device is matched by serial number against the changed id. If nothing
                // matches, the null result is ignored by SelectListItem.
                var changedDevice = SmartDeviceViewModels.FirstOrDefault(sd => sd.SmartDevice.SerialNumber == viewModelDialog.ChangedDeviceId);
                SelectListItem(changedDevice);
            }
            else
            {
                _messenger.Publish(new SnackBarMessage(this,
                                            GaltaLio.Factories.SnackBarMessageFactory.AlertMessage(Resource.OperationWasCancelled)));
            }
            return true;
        }

        /// <summary>
        /// Replaces the context's devices with observables built from the unit's list, then
        /// rebuilds the view models. A null list changes nothing.
        /// </summary>
        private void UpdateSmartDevices(ICollection<SmartDevice> newDevices)
        {
            if (newDevices == null)
            {
                return;
            }

            // The old view models are disposed before the context list is emptied. Initialize then
            // clears once more before it rebuilds.
            Clear();
            _context.ObservableDevice.SmartDevices.Clear();
            foreach (SmartDevice newDevice in newDevices)
            {
                SmartDeviceObservable observableDevice = SmartHomeObservableFactory.GetObservableDevice(newDevice);
                _context.ObservableDevice.SmartDevices.Add(observableDevice);
            }

            Initialize(null);

        }
        /// <summary>
        /// True means the current connection goes through the OSM server. The caller must stop, and
        /// an error dialog has already been shown.
        /// </summary>
        private bool CheckForOSMConnection()
        {
            if (_appConfigurationService.GetConnectionType() == ConnectionType.
                OsmServer)
            {
                ShowErrorDialog(Resource.SmartActionOsmServerConnectionNotSupported);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Navigation is not awaited, so the calling command returns while the dialog is still
        /// open.
        /// </summary>
        private void ShowErrorDialog(string message, bool displayConnection = true)
        {
            InfoDialogViewModel viewModelDialog = Mvx.IoCProvider.IoCConstruct<InfoDialogViewModel>();

            viewModelDialog.Title = Resource.SmartDevices;
            viewModelDialog.InfoMessage = message;
            viewModelDialog.IsError = true;
            viewModelDialog.DisplayConnectionButton = displayConnection;
            _navigationService.Navigate(viewModelDialog);
        }

        /// <summary>
        /// False when the configuration port is already in use. The error dialog is shown without a
        /// connection button.
        /// </summary>
        private bool IsPortAvilibility()
        {
            if (_serialPortChecker.IsConfigurationPortInUse)
            {
                ShowErrorDialog(Resource.DeviceIsOccupied, false);
                return false;
            }
            return true;
        }

        #region IContextUpdater
        /// <summary>
        /// Devices that are not CPX are left unchanged. For a CPX device its smart device list is
        /// cleared and rebuilt by each child view model, so the order of the sorted list carries
        /// over.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            ICpxDevice cpx = device as ICpxDevice;
            if (cpx == null)
            {
                return;
            }
            cpx?.SmartDevices.Clear();
            foreach (SmartDeviceViewModel smartDeviceViewModel in _smartDeviceViewModels)
            {
                smartDeviceViewModel.UpdateContext(device);
                // A negative LineIn means the device is not bound to an input line, so only
                // devices with a line number of 0 or more change the input settings.
                if (smartDeviceViewModel.SmartDevice.BaseDevice is ISmartDeviceInput input &&
                    input.LineIn >= 0)
                {
                    int lineIn = input.LineIn;
                    // Each parameter is read, changed and written back to the device
                    // configuration. The line's mode is set to enabled with non-permanent
                    // interlocking, and its input options are marked disabled.
                    CpxInputMode cpxInputMode = _memoryMapService.GetParam<CpxInputMode>(device.Config, input.LineIn);
                    cpxInputMode.Mode = InputMode.Enabled;
                    cpxInputMode.IsInterlockingPermanent = false;
                    _memoryMapService.SetParam(device.Config, cpxInputMode);

                    CpxInputOptions cpxInputOptions = _memoryMapService.GetParam<CpxInputOptions>(device.Config, lineIn);
                    cpxInputOptions.IsDisabled = true;
                    _memoryMapService.SetParam(device.Config, cpxInputOptions);
                }

            }
            _logger.Info($"{this} updated context");

        }
        #endregion
    }
}
