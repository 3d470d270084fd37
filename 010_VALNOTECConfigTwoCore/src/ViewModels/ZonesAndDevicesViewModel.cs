/*
 * Maintains the list of device view models built from the data context's observable device: wired
 * and wireless inputs, keypads, wired and wireless outputs, smart tags and remote controllers. It
 * keeps that list, the context's collections and the device configuration in step. Every entry
 * goes through AddInitializableElement into a master collection. That collection's change events
 * and each entry's Reorder event rebuild a sorted list and then the bound sorted-and-filtered
 * list, except while _suppressSorting is set during batch work. Messenger subscriptions drive
 * loading, search, removal, additions and input mode changes. Wired inputs in TEOL mode are paired
 * with the line eight ids away, and UpdateContext writes the entries back and resets the
 * configuration of every line no entry uses.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.Outputs;
using GaltaLio.Domain.RemoteController;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.SmartTag;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Domain.WirelessDevices.MagneticContacts.Models;
using GaltaLio.Exceptions;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.LanguageExtensions;
using GaltaLio.Models;
using GaltaLio.Models.NewZoneOrDevice;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.Messages.SmartHome;
using VALNOTEC.Config.Two.Core.Models.ZonesAndDevices;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class ZonesAndDevicesViewModel : BaseViewModel, IAddRemoveModel, IListItemSelector, IContextUpdater
    {
        /// <summary>
        /// Selected entry. It is cleared when SetContentCommand gets several or no view models, by
        /// Clear and Initialize, and when the last entry is removed.
        /// </summary>
        private BaseViewModel _selectedItem;

        public BaseViewModel SelectedItem
        {
            get { return _selectedItem; }
            set { SetProperty(ref _selectedItem, value); }
        }

        /// <summary>
        /// Index into ZonesAndDevicesViewModelsSortedAndFiltered; -1 means nothing is selected, the
        /// value the constructor and Initialize set.
        /// </summary>
        private int _selectedIndex;

        public int SelectedIndex
        {
            get { return _selectedIndex; }
            set
            {
                // Every assignment, including -1, is copied into SavedIndex before the change
                // notification is raised.
                SavedIndex = value;
                SetProperty(ref _selectedIndex, value);
            }
        }

        /// <summary>
        /// Master list of every entry in no particular order; its CollectionChanged handler
        /// rebuilds the two derived lists.
        /// </summary>
        private ObservableCollection<BaseViewModel> _zonesAndDevicesViewModels;
        /// <summary>
        /// Entries ordered by CreateSortedCollection. The remove paths also delete from it
        /// directly, so a Remove event on the master list only needs refiltering.
        /// </summary>
        private ObservableCollection<BaseViewModel> _zonesAndDevicesViewModelsSorted;
        /// <summary>
        /// Copy of the sorted list whose entries carry refreshed group data; it is replaced as a
        /// whole, so the binding sees a property change rather than item events.
        /// </summary>
        private ObservableCollection<BaseViewModel> _zonesAndDevicesViewModelsSortedAndFiltered;

        public ObservableCollection<BaseViewModel> ZonesAndDevicesViewModelsSortedAndFiltered
        {
            get { return _zonesAndDevicesViewModelsSortedAndFiltered; }
            set { SetProperty(ref _zonesAndDevicesViewModelsSortedAndFiltered, value); }
        }

        private readonly IDataContext _context;
        private readonly IInputService _inputService;
        private readonly IMemoryMapService _memoryMapService;
        private readonly ISmartTagService _smartTagService;
        private readonly IWirelessDeviceService _wirelessDeviceService;
        private readonly IRemoteControllerService _remoteControllerService;
        private readonly IAppConfigurationService _appConfigurationService;
        /// <summary>
        /// While true, master list change events and entry Reorder events are ignored, so batch
        /// loads and batch removals rebuild the derived lists only once at the end.
        /// </summary>
        private bool _suppressSorting;
        /// <summary>
        /// This class only ever sets it to true, after an addition that produced an entry.
        /// </summary>
        public bool AddedItem { get; set; }
        /// <summary>
        /// Set to true by removals and by ViewAppearing; this class never sets it back to false.
        /// </summary>
        public bool RemovedItem { get; set; }

        /// <summary>
        /// Line type of the last added zone or device, handed to the add dialog so it opens on that
        /// type again.
        /// </summary>
        private AddZoneOrDeviceDialogBaseViewModel.DeviceLineType _lastDeviceLineType;

        /// <summary>
        /// Holds the last value assigned to SelectedIndex.
        /// </summary>
        public int SavedIndex { get; set; }
        public bool IsMultiList { get; set; }
        /// <summary>
        /// Feature flags of the current context, set by Initialize. CreateSortedCollection reads
        /// it, so entries can only be added with sorting enabled after Initialize has run.
        /// </summary>
        public DeviceSupportedProperties Support { get; set; }

        public ZonesAndDevicesViewModel(IMemoryMapService memoryMapService, IInputService inputService, ISmartTagService smartTagService,
            IWirelessDeviceService wirelessDeviceService, IDataContext context, IRemoteControllerService remoteControllerService,
            IAppConfigurationService appConfigurationService)
        {
            _memoryMapService = memoryMapService;
            _inputService = inputService;
            _wirelessDeviceService = wirelessDeviceService;
            _smartTagService = smartTagService;
            _context = context;
            _remoteControllerService = remoteControllerService;
            _appConfigurationService = appConfigurationService;

            // Starts with no selection so ViewAppearing can choose a default entry.
            SelectedIndex = -1;
            Title = Resource.Devices;

            // The master list has to exist before any message handler adds to it.
            CreateObservableCollections();

            // The tokens are kept for the lifetime of this view model. The handlers cover reload,
            // search, removal, mode change, addition and write-back.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<RemoveDeviceMessage>(RemoveDevice));
            _subscriptionTokens.Add(_messenger.Subscribe<InputModeChangedMessage>(InputModeChanged));
            _subscriptionTokens.Add(_messenger.Subscribe<NewZoneOrDeviceMessage>(AddZoneOrDevice));
            _subscriptionTokens.Add(_messenger.Subscribe<DevicesChangedMessage>(DevicesChanged));
        }

        /// <summary>
        /// Writes the current entries into the device carried by the message; see UpdateContext.
        /// </summary>
        private void DevicesChanged(DevicesChangedMessage message)
        {
            UpdateContext(message.Device, message.Validates);
        }

        /// <summary>
        /// Removal requested from outside: RemoveSingleElementCommand asks for confirmation, and
        /// the message's callback runs only when the entry was actually removed.
        /// </summary>
        private async void RemoveDevice(RemoveDeviceMessage message)
        {
            if (await RemoveSingleElementCommand(message.ViewModel))
            {
                message.RemovedAction();
            }
        }

        /// <summary>
        /// Keeps the TEOL pair of a wired input in step with its mode. Only inputs with ids 0 to 7
        /// own a pair, and the second line of that pair is id + 8.
        /// </summary>
        private async void InputModeChanged(InputModeChangedMessage message)
        {
            var inputId = message.InputElement.Input.Id;
            var inputModel = message.InputElement;
            // Leaving TEOL drops the paired line, but only when that line is a wired input; see
            // RemoveConnectedTEOL.
            if (message.FromMode == InputMode.TEOL && inputId < 8)
            {
                RemoveConnectedTEOL(inputModel);
            }

            if (message.ToMode == InputMode.TEOL && inputId < 8)
            {
                if (IsTEOLBLineAvailable(inputId + 8))
                {
                    // The new line is built from the wired input with the same id in the context,
                    // so that input has to exist there. Its id is then raised by 8 and it takes
                    // the name carried by the message.
                    CpxWiredInput wiredInput = InputFactory.GetCpxWiredInput(_context.ObservableDevice.WiredInputs.First(wi => wi.Id == inputId) as ICpxInput);
                    wiredInput.Id += 8;
                    wiredInput.Name = message.Name;
                    var inputObservable = new CpxWiredInputObservable(wiredInput);
                    // Added with updateContext so the new input also enters the context; both
                    // models are then linked to each other.
                    var connectedTEOLModel = AddInitializableElement<WiredInputViewModel, CpxWiredInputObservable>(inputObservable, true) as WiredInputViewModel;
                    inputModel.UpdateConnectedTEOL(connectedTEOLModel);
                    connectedTEOLModel.UpdateConnectedTEOL(inputModel);
                }
                else
                {
                    // The line is taken. The alert shows its 1-based number, so input 3 gives 3 +
                    // 8 + 1 = 12.
                    var infoMessage = Resource.ToAddTEOLBRemoveZone.Replace("{0}", $"{inputId + 8 + 1}");
                    var viewModel = Mvx.IoCProvider.IoCConstruct<InfoDialogViewModel>();
                    viewModel.Title = Resource.ZoneTEOLB;
                    viewModel.InfoMessage = infoMessage;
                    viewModel.IsAlert = true;
                    await _navigationService.Navigate(viewModel);
                    // After the alert, the input is linked to whatever occupies the line. A
                    // wireless keypad, wireless input or wireless output view model (the output
                    // matched by device number) is tried first.
                    var deviceWithSameId = _zonesAndDevicesViewModels.FirstOrDefault(vm => (vm is WirelessKeypadViewModel k && k.Input.Id == inputId + 8) ||
                                                                                           (vm is WirelessInputViewModel w && w.Input.Id == inputId + 8) ||
                                                                                           (vm is WirelessOutputViewModel o && o.Output.WirelessDevice.Number == inputId + 8));
                    var smartDeviceWithSameId = _context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().FirstOrDefault(sd => sd.LineIn == inputId + 8);
                    // Falls back to a smart device input on that line, which is null when there is
                    // none, leaving the input without a link.
                    if (deviceWithSameId != null)
                    {
                        inputModel.UpdateConnectedTEOL(deviceWithSameId);
                    }
                    else
                    {
                        inputModel.UpdateConnectedTEOL(smartDeviceWithSameId);
                    }
                }
                // Refreshes the input so its view shows the new link.
                inputModel.ViewAppearing();
            }
        }

        /// <summary>
        /// Navigates to the entry, then selects its position in the filtered list; the index
        /// becomes -1 when the entry is not in that list.
        /// </summary>
        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            SetContentCommand(viewModel);
            var viewModelIndex = _zonesAndDevicesViewModelsSortedAndFiltered.IndexOf(viewModel);
            SelectedIndex = viewModelIndex;
        }

        /// <summary>
        /// Collects the matches of every searchable entry into one group headed by this view
        /// model's title.
        /// </summary>
        private void Search(SearchMessage message)
        {
            var searchedGroup = new SearchedElementsGroup
            {
                Header = Title
            };
            foreach (var viewModel in _zonesAndDevicesViewModels)
            {
                if (viewModel is ISearchViewModel search)
                {
                    search.Search(this, message, searchedGroup);
                }
            }
            // The group is appended even when nothing matched.
            message.SearchElementsGroups.Add(searchedGroup);
        }

        /// <summary>
        /// Accepts either one view model or a collection from a multi-select list. A single view
        /// model, or a collection holding exactly one, is refreshed and navigated to. A collection
        /// with several view models or none clears SelectedItem instead.
        /// </summary>
        public async void SetContentCommand(object viewModel)
        {
            if (viewModel == null)
            {
                return;
            }

            if (viewModel is BaseViewModel viewModelCast)
            {
                viewModelCast.ViewAppearing();
                await _navigationService.Navigate(viewModelCast);
            }
            else
            {
                // Any argument that is not a BaseViewModel is treated as ICollection<object>;
                // items in it that are not view models are ignored.
                var realModels = ((ICollection<object>) viewModel).Where(e => e is BaseViewModel).Cast<BaseViewModel>();
                if (realModels.Any())
                {
                    if (realModels.Count() > 1)
                    {
                        SelectedItem = null;
                    }
                    else
                    {
                        realModels.ElementAt(0).ViewAppearing();
                        await _navigationService.Navigate(realModels.ElementAt(0));
                    }
                }
                else
                {
                    SelectedItem = null;
                }
            }
        }

        /// <summary>
        /// Refreshes every entry each time the view appears, then recomputes the TEOL links.
        /// </summary>
        public override async void ViewAppearing()
        {
            RemovedItem = true;
            // With more than one entry and nothing selected, the second entry of the filtered list
            // (index 1) becomes the default. With a single entry nothing is selected.
            if (_zonesAndDevicesViewModels.Count > 1 && SelectedIndex == -1)
            {
                SelectedIndex = 1;
                SelectedItem = ZonesAndDevicesViewModelsSortedAndFiltered[1];
                SelectedItem?.ViewAppearing();
            }

            // The entries' ViewAppearing calls run in parallel on the thread pool, so they must
            // cope with running concurrently. The TEOL links are refreshed only after all of them
            // have finished, and the await also waits for that continuation.
            await Task.Run(() =>
                {
                    Parallel.ForEach(_zonesAndDevicesViewModels, viewModel => { viewModel.ViewAppearing(); });
                })
                .ContinueWith(t => { UpdateConnectedTEOLs(); });
        }

        /// <summary>
        /// Disposes every entry after the base cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            foreach (var viewModel in _zonesAndDevicesViewModels)
            {
                viewModel.Dispose();
            }
        }

        /// <summary>
        /// Replaces the master list and hooks its change handler. Clear disposes the old entries
        /// before calling this, and the derived lists keep their old content until the next
        /// reorder.
        /// </summary>
        private void CreateObservableCollections()
        {
            _zonesAndDevicesViewModels = new ObservableCollection<BaseViewModel>();
            _zonesAndDevicesViewModels.CollectionChanged += OnZonesAndDevicesChanged;
        }

        /// <summary>
        /// Handles entry Reorder events and master list changes other than removals. It rebuilds
        /// the sorted list, then the filtered list from it, then the TEOL links, in that order
        /// because each step reads the result of the one before.
        /// </summary>
        private void OnReorder()
        {
            if (_suppressSorting)
            {
                return;
            }

            CreateSortedCollection();
            UpdateFilteredCollection();
            UpdateConnectedTEOLs();
        }

        /// <summary>
        /// For each wired input in TEOL mode, looks up the state of its partner line.
        /// </summary>
        private void UpdateConnectedTEOLs()
        {
            foreach (var wiredInputModel in _zonesAndDevicesViewModels.OfType<WiredInputViewModel>())
            {
                if (wiredInputModel.Input.Mode != InputMode.TEOL)
                {
                    continue;
                }
                // The partner is id + 8 below 8 and id - 8 otherwise, so 2 pairs with 10 and 10
                // pairs with 2.
                var wiredZoneDiff = wiredInputModel.Input.Id < 8 ? 8 : -8;
                // A free partner line means the input has no link.
                if (IsTEOLBLineAvailable(wiredInputModel.Input.Id + wiredZoneDiff))
                {
                    wiredInputModel.UpdateConnectedTEOL(null);
                }
                else
                {
                    // For an occupied line, the link goes to the first match in this order:
                    // wireless keypad, wireless input, wireless output (by device number), wired
                    // input, and last the smart device input. That last one is null when nothing
                    // matches.
                    var keypadModel = _zonesAndDevicesViewModels.OfType<WirelessKeypadViewModel>().FirstOrDefault(km => km.Input.Id == wiredInputModel.Input.Id + wiredZoneDiff);
                    var wirelessInputModel = _zonesAndDevicesViewModels.OfType<WirelessInputViewModel>().FirstOrDefault(wi => wi.Input.Id == wiredInputModel.Input.Id + wiredZoneDiff);
                    var wirelessOutputModel = _zonesAndDevicesViewModels.OfType<WirelessOutputViewModel>().FirstOrDefault(wo => wo.Output.WirelessDevice.Number == wiredInputModel.Input.Id + wiredZoneDiff);
                    var smartDeviceInput = _context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().FirstOrDefault(sd => sd.LineIn == wiredInputModel.Input.Id + wiredZoneDiff);
                    var wiredModel = _zonesAndDevicesViewModels.OfType<WiredInputViewModel>().FirstOrDefault(wi => wi.Input.Id == wiredInputModel.Input.Id + wiredZoneDiff);
                    if (keypadModel != null)
                    {
                        wiredInputModel.UpdateConnectedTEOL(keypadModel);
                    }
                    else if (wirelessInputModel != null)
                    {
                        wiredInputModel.UpdateConnectedTEOL(wirelessInputModel);
                    }
                    else if (wirelessOutputModel != null)
                    {
                        wiredInputModel.UpdateConnectedTEOL(wirelessOutputModel);
                    }
                    else if (wiredModel != null)
                    {
                        wiredInputModel.UpdateConnectedTEOL(wiredModel);
                    }
                    else
                    {
                        wiredInputModel.UpdateConnectedTEOL(smartDeviceInput);
                    }
                }
            }

            // A selected wired input is refreshed so its view shows the updated link.
            if (SelectedItem is WiredInputViewModel)
            {
                SelectedItem.ViewAppearing();
            }
        }

        /// <summary>
        /// A Remove only needs refiltering, because the remove paths have already deleted the entry
        /// from the sorted list. Adds, resets and any other change trigger a full reorder.
        /// </summary>
        private void OnZonesAndDevicesChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (_suppressSorting)
            {
                return;
            }
            if (e.Action == NotifyCollectionChangedAction.Remove)
            {
                UpdateFilteredCollection();
            }
            else
            {
                OnReorder();
            }
        }

        /// <summary>
        /// Every sorted entry must be an IGroupedModel. Each entry gets a new ModelGroup with its
        /// own id and title plus the distinct group ids in the list; entries in groups A, A and B
        /// all receive {A, B}. The filtered list is then replaced by a new collection.
        /// </summary>
        private void UpdateFilteredCollection()
        {
            var groupsAvailable = _zonesAndDevicesViewModelsSorted.Cast<IGroupedModel>().Select(d => d.Group.GroupId).Distinct();
            for (int i = 0; i < _zonesAndDevicesViewModelsSorted.Count; i++)
            {
                var deviceModel = (IGroupedModel)_zonesAndDevicesViewModelsSorted[i];
                deviceModel.Group = new ModelGroup(deviceModel.Group.GroupId, deviceModel.Group.GroupTitle, groupsAvailable);
            }

            ZonesAndDevicesViewModelsSortedAndFiltered = new ObservableCollection<BaseViewModel>(_zonesAndDevicesViewModelsSorted);
        }

        /// <summary>
        /// Orders entries in four blocks: zone-like lines, outputs, smart tags, then remote
        /// controllers, each block ordered by OrderKey. Support decides which block wireless
        /// outputs join.
        /// </summary>
        private void CreateSortedCollection()
        {
            IEnumerable<BaseViewModel> wirelessInputOutputKeypadModels, wirelessWiredOutputModels;
            // With WirelessSirenWithoutZones, wireless outputs sort with the wired outputs.
            // Otherwise they sort among inputs and keypads, so a wireless output with key 5 lands
            // between inputs with keys 4 and 6.
            if (Support.WirelessSirenWithoutZones)
            {
                // OfType<IOrderedViewModel<uint>> drops any entry of these types that has no uint
                // order key, and such an entry would not appear in the list.
                wirelessInputOutputKeypadModels = _zonesAndDevicesViewModels.Where(e => e is WirelessInputViewModel || e is WirelessKeypadViewModel || e is WiredInputViewModel)
                    .OfType<IOrderedViewModel<uint>>()
                    .OrderBy(k => k.OrderKey)
                    .Cast<BaseViewModel>();
                wirelessWiredOutputModels = _zonesAndDevicesViewModels.Where(e => e is WiredOutputViewModel || e is WirelessOutputViewModel)
                    .OfType<IOrderedViewModel<uint>>()
                    .OrderBy(k => k.OrderKey)
                    .Cast<BaseViewModel>();
            }
            else
            {
                wirelessWiredOutputModels = _zonesAndDevicesViewModels.OfType<WiredOutputViewModel>()
                    .OrderBy(k => k.OrderKey)
                    .Cast<BaseViewModel>();
                wirelessInputOutputKeypadModels = _zonesAndDevicesViewModels.Where(e => e is WirelessInputViewModel || e is WirelessOutputViewModel || e is WirelessKeypadViewModel || e is WiredInputViewModel)
                    .OfType<IOrderedViewModel<uint>>()
                    .OrderBy(k => k.OrderKey)
                    .Cast<BaseViewModel>();
            }

            var smartTagModels = _zonesAndDevicesViewModels.OfType<SmartTagPastilleViewModel>()
                .OrderBy(k => k.OrderKey)
                .Cast<BaseViewModel>();
            var remoteControllerModels = _zonesAndDevicesViewModels.OfType<RemoteControllerViewModel>()
                .OrderBy(k => k.OrderKey)
                .Cast<BaseViewModel>();
            // The concatenation fixes the block order. Entries of any type not named above are
            // left out of the sorted list.
            var sortedCollection = wirelessInputOutputKeypadModels.Concat(wirelessWiredOutputModels)
                .Concat(smartTagModels)
                .Concat(remoteControllerModels);
            _zonesAndDevicesViewModelsSorted = new ObservableCollection<BaseViewModel>(sortedCollection);
        }

        /// <summary>
        /// Removes a multi-selection after a single confirmation that states the item count; null
        /// or empty input does nothing.
        /// </summary>
        public async void RemoveElementsCommand(object elements)
        {
            if (elements == null)
            {
                return;
            }

            var modelsCollection = ((IEnumerable)elements).Cast<BaseViewModel>().ToArray();
            if (modelsCollection.Length != 0)
            {
                var viewModel = DialogAssistant.AskUser(DialogType.RemoveItems, modelsCollection.Length);
                var result = await _navigationService.Navigate<DialogResult>(viewModel);
                if (result == DialogResult.Cancel)
                {
                    return;
                }

                // Sorting stays suppressed during the loop. The master list's Remove events
                // therefore do not refilter, and the filtered list still holds the removed entries
                // while indexes are read.
                _suppressSorting = true;
                var selectedIndex = SelectedIndex;
                foreach (var model in modelsCollection)
                {
                    // Keeps the filtered-list index of the entry about to be removed. After the
                    // loop it holds the position of the last entry in the array, or -1 if that
                    // entry was not listed.
                    selectedIndex = ZonesAndDevicesViewModelsSortedAndFiltered.IndexOf(model);
                    // No per-item dialog here, because the batch was confirmed above.
                    await RemoveSingleElementCommand(model, false);
                }

                // Built from the removed models after they are gone. The user is asked only when
                // some of them are zones with smart rules. Answering No sets DisconnectOnly, and
                // the message is published only in this case.
                var smartRulesMessage = new SmartRulesRemoveConnectedDevicesMessage(this, modelsCollection, _context);
                if (smartRulesMessage.ZonesWithRules.Any())
                {
                    var dialog = DialogAssistant.AskUser(DialogType.RemoveConnectedSmartRules);
                    var dialogResult = await _navigationService.Navigate<DialogResult>(dialog);
                    smartRulesMessage.DisconnectOnly = dialogResult == DialogResult.No;
                    _messenger.Publish(smartRulesMessage);
                }
                RemovedItem = true;

                // Re-enabling sorting and refiltering once shows the result of the whole batch;
                // each removal has already pruned the sorted list.
                _suppressSorting = false;
                UpdateFilteredCollection();

                if (_zonesAndDevicesViewModels.Count > 0)
                {
                    // Steps the selection back by one when the stored index equals the number of
                    // remaining entries; 4 entries left with index 4 gives 3.
                    if (_zonesAndDevicesViewModels.Count == selectedIndex)
                    {
                        selectedIndex--;
                    }

                    SelectedIndex = selectedIndex;
                }
                else
                {
                    // Nothing is left to select.
                    SelectedIndex = -1;
                    SelectedItem = null;
                }
            }
        }

        /// <summary>
        /// Removes one entry from the lists and its backing object from the context. It returns
        /// false only when the optional confirmation is declined. Batch callers pass false because
        /// they confirm once for all items.
        /// </summary>
        public async Task<bool> RemoveSingleElementCommand(BaseViewModel viewModel, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var removeElementDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var isRemoveConfirmed = await _navigationService.Navigate<int, bool>(removeElementDialog, 1);
                if (!isRemoveConfirmed)
                {
                    return false;
                }
            }
            RemovedItem = true;
            // The entry is disposed and taken out of the sorted list before the master list, so
            // the refilter triggered by the master list's Remove event already sees it gone.
            viewModel.Dispose();

            _zonesAndDevicesViewModelsSorted.Remove(viewModel);
            _zonesAndDevicesViewModels.Remove(viewModel);

            switch (viewModel)
            {
                case WirelessInputViewModel wirelessInput:
                    _context.ObservableDevice.WirelessInputs.Remove(wirelessInput.Input);
                    break;
                case WirelessKeypadViewModel wirelessKeypad:
                    _context.ObservableDevice.WirelessInputs.Remove(wirelessKeypad.Input);
                    break;
                case WirelessOutputViewModel wirelessOutput:
                    _context.ObservableDevice.WirelessOutputs.Remove(wirelessOutput.Output);
                    break;
                // Wired TEOL inputs also handle their pair. A first line (ids 0 to 7) removes its
                // wired second line. A second line (ids 8 to 15) only clears the link on the first
                // line, which stays.
                case WiredInputViewModel wiredInput:
                    _context.ObservableDevice.WiredInputs.Remove(wiredInput.Input);
                    if (wiredInput.Input.Mode == InputMode.TEOL)
                    {
                        if (wiredInput.Input.Id < 8)
                        {
                            RemoveConnectedTEOL(wiredInput);
                        }
                        else if (wiredInput.Input.Id < 16)
                        {
                            var connectedTEOLModel = wiredInput.ConnectedTEOLModel as WiredInputViewModel;
                            connectedTEOLModel?.UpdateConnectedTEOL(null);
                        }
                    }
                    break;
                case WiredOutputViewModel wiredOutput:
                    _context.ObservableDevice.WiredOutputs.Remove(wiredOutput.Output);
                    break;
                case RemoteControllerViewModel remoteController:
                    _context.ObservableDevice.RemoteControllers.Remove(remoteController.RemoteController);
                    break;
                case SmartTagPastilleViewModel smartTag:
                    _context.ObservableDevice.SmartTags.Remove(smartTag.SmartTag);
                    break;
            }
            return true;
        }

        /// <summary>
        /// A line id is free when no wireless input, wired input, wireless output device number or
        /// smart device input line in the context uses it.
        /// </summary>
        private bool IsTEOLBLineAvailable(int id)
        {
            return !_context.ObservableDevice.WirelessInputs.Any(wi => wi.Id == id) &&
                   !_context.ObservableDevice.WiredInputs.Any(wi => wi.Id == id) &&
                   !_context.ObservableDevice.WirelessOutputs.Any(wo => wo.WirelessDevice.Number == id) &&
                   !_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().Any(sd => sd.LineIn == id);
        }

        /// <summary>
        /// Removes the wired input paired with this one (id + 8 below 8, id - 8 otherwise) from the
        /// context and from both lists, then clears the link. When the partner is not a wired input
        /// view model, nothing changes.
        /// </summary>
        private void RemoveConnectedTEOL(WiredInputViewModel wiredInputViewModel)
        {
            int wiredZoneDiff = wiredInputViewModel.Input.Id < 8 ? 8 : -8;
            var idConnectedTEOL = wiredInputViewModel.Input.Id + wiredZoneDiff;
            var connectedTEOLModel = _zonesAndDevicesViewModels.OfType<WiredInputViewModel>().FirstOrDefault(wi => wi.Input.Id == idConnectedTEOL);
            if (connectedTEOLModel != null)
            {
                _context.ObservableDevice.WiredInputs.Remove(connectedTEOLModel.Input);
                connectedTEOLModel.Dispose();
                _zonesAndDevicesViewModelsSorted.Remove(connectedTEOLModel);
                _zonesAndDevicesViewModels.Remove(connectedTEOLModel);

                wiredInputViewModel.UpdateConnectedTEOL(null);
            }
        }

        /// <summary>
        /// Opens the add dialog with the type validator and the last used line type. The dialog's
        /// return value is not used here; additions are handled by AddZoneOrDevice when a
        /// NewZoneOrDeviceMessage arrives.
        /// </summary>
        public async void AddZoneOrDeviceCommand()
        {
            var viewModel = (AddZoneOrDeviceDialogBaseViewModel)Mvx.IoCProvider.Resolve<IAddZoneOrDeviceDialogViewModel>();
            viewModel.IsCorrectWirelessDeviceType = IsCorrectDeviceType;
            await _navigationService.Navigate<AddZoneOrDeviceDialogBaseViewModel.DeviceLineType, NewZoneOrDevice>(viewModel, _lastDeviceLineType);
        }

        /// <summary>
        /// Builds the model object for the requested kind, adds it with updateContext so it also
        /// enters the context, and remembers the line type. Unknown kinds and unknown wireless
        /// serial numbers add nothing.
        /// </summary>
        private void AddZoneOrDevice(NewZoneOrDeviceMessage message)
        {
            BaseViewModel newModel = null;

            var newZoneOrDevice = message.NewZoneOrDevice;
            switch (newZoneOrDevice)
            {
                case NewWiredInput newWiredInput:
                    if (newWiredInput.ZoneNumber >= 8)
                    {
                        var inputModel = _zonesAndDevicesViewModels.OfType<WiredInputViewModel>().FirstOrDefault(el => el.Input.Id == newWiredInput.ZoneNumber - 8);
                        if (inputModel != null)
                        {
                            _messenger.Publish(new InputModeChangedMessage(inputModel)
                            {
                                ToMode = InputMode.TEOL,
                                InputElement = inputModel,
                                Name = newWiredInput.Name
                            });
                            return;
                        }
                    }

                    // Otherwise a plain wired input is created at the requested number.
                    var input = InputFactory.GetCpxWiredInput((short) newWiredInput.ZoneNumber);
                    input.Name = newWiredInput.Name;
                    var inputObservable = new CpxWiredInputObservable(input);
                    newModel = AddInitializableElement<WiredInputViewModel, CpxWiredInputObservable>(inputObservable, true);

                    _lastDeviceLineType = AddZoneOrDeviceDialogBaseViewModel.DeviceLineType.WiredInput;
                    break;
                case NewWiredOutput newWiredOutput:
                    var output = OutputFactory.GetCpxWiredOutput(newWiredOutput.OutputNumber);
                    output.Name = newWiredOutput.Name;
                    var wiredOutputObservable = new CpxWiredOutputObservable(_context.CurrentContext, output);
                    newModel = AddInitializableElement<WiredOutputViewModel, CpxWiredOutputObservable>(wiredOutputObservable, true);

                    _lastDeviceLineType = AddZoneOrDeviceDialogBaseViewModel.DeviceLineType.WiredOutput;
                    break;
                case NewWirelessDevice newWirelessDevice:
                    // The device is looked up by serial number; the type tests below decide which
                    // wrapper gets built.
                    var wirelessDevice = _wirelessDeviceService.GetDeviceInstance(newWirelessDevice.SerialNumber);
                    if (wirelessDevice == null)
                    {
                        return;
                    }

                    if (newZoneOrDevice is NewWirelessInput newWirelessInput)
                    {
                        wirelessDevice.Number = newWirelessInput.ZoneNumber;
                        if (_wirelessDeviceService.IsKeypad(wirelessDevice))
                        {
                            var keypadInput = newZoneOrDevice as NewWirelessKeypad;
                            var keypad = InputFactory.GetWirelessKeypad(wirelessDevice);
                            keypad.Name = newWirelessInput.Name;
                            // A multi-partition keypad gets every partition. Otherwise the chosen
                            // partition number is 1-based, so partition 3 sets index 2, and the
                            // unassigned value sets none.
                            if (keypadInput.SupportMultiPartitions)
                            {
                                for (short i = 0; i < keypad.Partitions.Count; i++)
                                {
                                    keypad.Partitions[i] = true;
                                }
                            }
                            else if (keypadInput.Partition != WirelessKeypadObservable.UnassignedPartition)
                            {
                                var partitionIndex = (short) (keypadInput.Partition - 1);
                                keypad.Partitions[partitionIndex] = true;
                            }

                            var keypadObservable = WirelessInputObservableFactory.GetWirelessKeypadObservable(keypad);
                            newModel = AddInitializableElement<WirelessKeypadViewModel, WirelessKeypadObservable>(keypadObservable, true);

                            _lastDeviceLineType = AddZoneOrDeviceDialogBaseViewModel.DeviceLineType.Wireless;
                        }
                        else
                        {
                            var wirelessInput = InputFactory.GetWirelessInput(wirelessDevice);
                            wirelessInput.Name = newWirelessInput.Name;
                            // Detectors with an LED signal alarms with it, and MC30 magnetic
                            // contacts get VeryFrequentAlarms; AddWirelessInput applies the same
                            // defaults.
                            if (wirelessDevice is IDetectorWithLED)
                            {
                                wirelessInput.SignalAlarmWithLED = true;
                            }

                            if (wirelessDevice is Mc30MagneticContact)
                            {
                                wirelessInput.VeryFrequentAlarms = true;
                            }
                            var wirelessInputObservable = WirelessInputObservableFactory.GetWirelessInputObservable(wirelessInput);
                            newModel = AddInitializableElement<WirelessInputViewModel, WirelessInputObservable>(wirelessInputObservable, true);

                            _lastDeviceLineType = AddZoneOrDeviceDialogBaseViewModel.DeviceLineType.Wireless;
                        }
                    }
                    else if (newZoneOrDevice is NewWirelessOutput newWirelessOutput)
                    {
                        // The device number is the zone line, while the output id is the separate
                        // output line.
                        wirelessDevice.Number = newWirelessOutput.ZoneNumber;
                        var wirelessOutput = OutputFactory.GetWirelessOutput(wirelessDevice);
                        wirelessOutput.Name = newWirelessOutput.Name;
                        wirelessOutput.Id = newWirelessOutput.OutputNumber;
                        var outputObservable = new CpxWirelessOutputObservable(_context.CurrentContext, wirelessOutput);
                        newModel = AddInitializableElement<WirelessOutputViewModel, CpxWirelessOutputObservable>(outputObservable, true);

                        _lastDeviceLineType = AddZoneOrDeviceDialogBaseViewModel.DeviceLineType.Wireless;
                    }
                    else if (newZoneOrDevice is NewWirelessSmartTag newWirelessSmartTag)
                    {
                        // The zone number becomes the device number, and the chosen user is
                        // attached to the tag.
                        wirelessDevice.Number = newWirelessSmartTag.ZoneNumber;
                        var smartTag = SmartTagFactory.GetSmartTag(wirelessDevice);
                        smartTag.User = newWirelessSmartTag.User;
                        var smartTagObservable = SmartTagObservableFactory.GetSmartTagObservable(_context.ObservableDevice.Users, smartTag);
                        newModel = AddInitializableElement<SmartTagPastilleViewModel, SmartTagObservable>(smartTagObservable, true);

                        _lastDeviceLineType = AddZoneOrDeviceDialogBaseViewModel.DeviceLineType.Wireless;
                    }
                    else if (newZoneOrDevice is NewWirelessRemoteController newWirelessRemoteController)
                    {
                        // Same pattern for remote controllers; the device type of the context
                        // selects the factory's variant.
                        wirelessDevice.Number = newWirelessRemoteController.ZoneNumber;
                        var deviceType = _context.ObservableDevice.Type;
                        var remoteController = RemoteControllerFactory.GetRemoteController(wirelessDevice, deviceType);
                        remoteController.User = newWirelessRemoteController.User;
                        var remoteControllerObservable = new RemoteControllerObservable(remoteController, _context.ObservableDevice.Users);
                        newModel = AddInitializableElement<RemoteControllerViewModel, RemoteControllerObservable>(remoteControllerObservable, true);

                        _lastDeviceLineType = AddZoneOrDeviceDialogBaseViewModel.DeviceLineType.Wireless;
                    }

                    break;
                default:
                    return;
            }

            // newModel stays null when nothing was built or AddInitializableElement rejected a
            // used id, and the selection is then left unchanged. Otherwise the new entry is
            // selected, or index 1 when it is not in the filtered list.
            if (newModel != null)
            {
                AddedItem = true;
                var index = ZonesAndDevicesViewModelsSortedAndFiltered.IndexOf(newModel);
                SelectedIndex = index >= 0 ? index : 1;
            }
        }

        /// <summary>
        /// Runs wireless detection when the connection type supports it and adds each detected
        /// device on the first free line of its kind. Both exception types are shown as an alert
        /// snack bar.
        /// </summary>
        public async void DetectDeviceCommand()
        {
            try
            {
                if (!_wirelessDeviceService.WirelessDeviceDetectionSupported(_appConfigurationService.GetConnectionType()))
                {
                    throw new WirelessDeviceDetectionException(Resource.WirelessDeviceDetectionNotSupperted);
                }
                var viewModel = Mvx.IoCProvider.IoCConstruct<DetectWirelessDeviceDialogViewModel>();
                viewModel.IsCorrectWirelessDeviceType = IsCorrectDeviceType;

                var data = await _navigationService.Navigate<List<KeeloqFrameSBase>>(viewModel);
                // Null means the dialog closed without data.
                if (data == null)
                {
                    return;
                }

                foreach (var keeloqFrameS in data)
                {
                    var wirelessDevice = _wirelessDeviceService.GetDeviceInstance(keeloqFrameS.SerialNumber, keeloqFrameS.Sync, keeloqFrameS.ReSync);
                    // An unknown serial number ends the method, so frames after it are not added.
                    if (wirelessDevice == null)
                    {
                        return;
                    }

                    // The device is classified in this order: input, output, smart tag, remote
                    // controller. A device matching none of them is skipped.
                    if (_wirelessDeviceService.IsInput(wirelessDevice))
                    {
                        AddWirelessInput(wirelessDevice);
                    }
                    else if (_wirelessDeviceService.IsOutput(wirelessDevice))
                    {
                        AddWirelessOutput(wirelessDevice);
                    }
                    else if (_wirelessDeviceService.IsSmartTag(wirelessDevice))
                    {
                        AddSmartTag(wirelessDevice);
                    }
                    else if (_wirelessDeviceService.IsRemoteController(wirelessDevice))
                    {
                        AddRemoteController(wirelessDevice);
                    }
                }
            }
            catch (WirelessDeviceException e)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(e.Message)));
            }
            catch (WirelessDeviceDetectionException e)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(e.Message)));
            }
        }

        /// <summary>
        /// Validator handed to the add and detect dialogs. DeviceIsSupported starts true and turns
        /// false only when the current context type is missing from the device's list. Duplicate
        /// serial numbers are checked only once the serial is complete.
        /// </summary>
        private ValidateDeviceTypeResult IsCorrectDeviceType(WirelessDevice wirelessDevice, bool isSerialComplete)
        {
            var result = new ValidateDeviceTypeResult
            {
                DeviceIsSupported = true
            };
            bool isTypeCorrect = true;
            // A null device gets the wrong-type message but is still reported as supported.
            if (wirelessDevice == null)
            {
                result.ErrorMessage = Resource.WrongDeviceType;
                return result;
            }

            if (_wirelessDeviceService.IsInput(wirelessDevice))
            {
                // A matching serial number among the context's wireless inputs marks the device as
                // already present; the branches below repeat this for outputs, smart tags and
                // remotes.
                if (isSerialComplete && _context.ObservableDevice.WirelessInputs.Count(e => e is WirelessInputObservable wi
                                                                                            && wi.WirelessDevice.SerialNumber == wirelessDevice.SerialNumber) > 0)
                {
                    result.ErrorMessage = Resource.WirelessDeviceWithThisSerialNumberAlreadyExists;
                    result.DeviceAlreadyExists = true;
                }
            }
            else if (_wirelessDeviceService.IsOutput(wirelessDevice))
            {
                if (isSerialComplete && _context.ObservableDevice.WirelessOutputs.Count(e => e is CpxWirelessOutputObservable wo
                                                                                             && wo.WirelessDevice.SerialNumber == wirelessDevice.SerialNumber) > 0)
                {
                    result.ErrorMessage = Resource.WirelessDeviceWithThisSerialNumberAlreadyExists;
                    result.DeviceAlreadyExists = true;
                }
            }
            else if (_wirelessDeviceService.IsSmartTag(wirelessDevice))
            {
                if (isSerialComplete && _context.ObservableDevice.SmartTags.Count(e => e is SmartTagObservable wi
                                                                                       && wi.WirelessDevice.SerialNumber == wirelessDevice.SerialNumber) > 0)
                {
                    result.ErrorMessage = Resource.WirelessDeviceWithThisSerialNumberAlreadyExists;
                    result.DeviceAlreadyExists = true;
                }
            }
            else if (_wirelessDeviceService.IsRemoteController(wirelessDevice))
            {
                if (isSerialComplete && _context.ObservableDevice.RemoteControllers.Count(e => e is RemoteControllerObservable wi
                                                                                               && wi.WirelessDevice.SerialNumber == wirelessDevice.SerialNumber) > 0)
                {
                    result.ErrorMessage = Resource.WirelessDeviceWithThisSerialNumberAlreadyExists;
                    result.DeviceAlreadyExists = true;
                }
            }
            else
            {
                // Unknown types skip the support check below.
                isTypeCorrect = false;
                result.ErrorMessage = Resource.WrongDeviceType;
            }

            // This message replaces any duplicate message set above, while DeviceAlreadyExists
            // keeps its value.
            if (isTypeCorrect && !wirelessDevice.AvailableDevices.Contains(_context.CurrentContext.Type))
            {
                result.ErrorMessage = string.Format(Resource.DeviceNotSupported, _context.CurrentContext.Type.ToString());
                result.DeviceIsSupported = false;
            }
            return result;
        }

        /// <summary>
        /// Disposes all entries and starts a fresh master list with no selection.
        /// </summary>
        private void Clear()
        {
            foreach (var viewModel in _zonesAndDevicesViewModels)
            {
                viewModel.Dispose();
            }

            CreateObservableCollections();
            SelectedItem = null;
        }

        /// <summary>
        /// Reloads everything from the context for a new configuration. Sorting is suppressed while
        /// entries are added without updateContext, since their objects already live in the
        /// context, and a single rebuild follows.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            _suppressSorting = true;
            Clear();
            var deviceData = _context.ObservableDevice;
            // Support has to be set before the sorted list is built.
            Support = _context.CurrentContext.Properties.Support;
            foreach (var deviceInput in deviceData.WirelessInputs)
            {
                // Keypads are tested first so that they get the keypad view model.
                if (deviceInput is WirelessKeypadObservable keypadInput)
                {
                    AddInitializableElement<WirelessKeypadViewModel, WirelessKeypadObservable>(keypadInput);
                }
                else if (deviceInput is WirelessInputObservable wirelessInput)
                {
                    AddInitializableElement<WirelessInputViewModel, WirelessInputObservable>(wirelessInput);
                }
            }
            foreach (var wirelessOutput in deviceData.WirelessOutputs.Cast<CpxWirelessOutputObservable>())
            {
                AddInitializableElement<WirelessOutputViewModel, CpxWirelessOutputObservable>(wirelessOutput);
            }
            foreach (var smartTag in deviceData.SmartTags.Cast<SmartTagObservable>())
            {
                AddInitializableElement<SmartTagPastilleViewModel, SmartTagObservable>(smartTag);
            }
            foreach (var remoteController in deviceData.RemoteControllers.Cast<RemoteControllerObservable>())
            {
                AddInitializableElement<RemoteControllerViewModel, RemoteControllerObservable>(remoteController);
            }
            foreach (var wiredInput in deviceData.WiredInputs.Cast<CpxWiredInputObservable>())
            {
                AddInitializableElement<WiredInputViewModel, CpxWiredInputObservable>(wiredInput);
            }
            foreach (var wiredOutput in deviceData.WiredOutputs.Cast<CpxWiredOutputObservable>())
            {
                AddInitializableElement<WiredOutputViewModel, CpxWiredOutputObservable>(wiredOutput);
            }

            _suppressSorting = false;
            // A synthetic Reset event triggers the single full reorder now that sorting is enabled
            // again.
            OnZonesAndDevicesChanged(this, new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
            SelectedIndex = -1;
            SelectedItem = null;
            // With nothing selected, ViewAppearing picks the default entry and refreshes all
            // entries.
            ViewAppearing();
        }

        /// <summary>
        /// The device gets the first free wireless line from the input service, and the output gets
        /// its first empty output line. Service failures and missing fields are shown as an alert.
        /// </summary>
        private void AddWirelessOutput(WirelessDevice wirelessDevice)
        {
            try
            {
                wirelessDevice.Number = _inputService.GetAvailableWirelessLineId();
                var cpxWirelessOutput = OutputFactory.GetWirelessOutput(wirelessDevice);
                var lineNumber = _wirelessDeviceService.GetOutputFirstEmptyLineNumber();
                cpxWirelessOutput.Id = lineNumber;
                var cpxWirelessOutputObservable = new CpxWirelessOutputObservable(_context.CurrentContext, cpxWirelessOutput);
                AddInitializableElement<WirelessOutputViewModel, CpxWirelessOutputObservable>(cpxWirelessOutputObservable, true);
            }
            catch (WirelessDeviceException e)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(e.Message)));
            }
            catch (MissingFieldException e)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(e.Message)));
            }
        }

        /// <summary>
        /// Assigns the first free wireless line; keypads also receive a default partition.
        /// </summary>
        private void AddWirelessInput(WirelessDevice wirelessDevice)
        {
            try
            {
                var wirelessLineId = _inputService.GetAvailableWirelessLineId();
                wirelessDevice.Number = wirelessLineId;
                if (_wirelessDeviceService.IsKeypad(wirelessDevice))
                {
                    var keypadInput = InputFactory.GetWirelessKeypad(wirelessDevice);
                    var wirelessKeypadObservable = WirelessInputObservableFactory.GetWirelessKeypadObservable(keypadInput);
                    var device = _context.CpxObservableDevice;
                    // Partitions count as used only when they come from keypads with no unassigned
                    // entry. The first default partition not in that set is assigned, so default
                    // partitions 1, 2, 3 with one keypad on 1 give 2. When every default partition
                    // is used, the keypad gets none.
                    var usedPartitions = device.WirelessInputs.OfType<WirelessKeypadObservable>()
                        .Where(k => k.UsedPartitions.All(p => p != WirelessKeypadObservable.UnassignedPartition))
                        .SelectMany(k => k.UsedPartitions);
                    var availablePartitions = device.Partitions.Where(p => p.IsDefault).Select(p => p.Id);
                    var notUsedPartitions = availablePartitions.Except(usedPartitions);
                    if (notUsedPartitions.Any())
                    {
                        var availablePartition = notUsedPartitions.First();
                        wirelessKeypadObservable.Partitions.Add(availablePartition, true);
                    }
                    AddInitializableElement<WirelessKeypadViewModel, WirelessKeypadObservable>(wirelessKeypadObservable, true);
                }
                else
                {
                    var input = InputFactory.GetWirelessInput(wirelessDevice);
                    if (wirelessDevice is IDetectorWithLED)
                    {
                        input.SignalAlarmWithLED = true;
                    }

                    if (wirelessDevice is Mc30MagneticContact)
                    {
                        input.VeryFrequentAlarms = true;
                    }
                    var wirelessInputObservable = WirelessInputObservableFactory.GetWirelessInputObservable(input);
                    AddInitializableElement<WirelessInputViewModel, WirelessInputObservable>(wirelessInputObservable, true);
                }
            }
            catch (WirelessDeviceException e)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(e.Message)));
            }
        }

        /// <summary>
        /// The number comes from the smart tag service's first index; a MissingFieldException is
        /// shown as an alert.
        /// </summary>
        private void AddSmartTag(WirelessDevice wirelessDevice)
        {
            try
            {
                wirelessDevice.Number = _smartTagService.GetFirstIndex();
                var smartTag = SmartTagFactory.GetSmartTag(_context.ObservableDevice.Users, wirelessDevice);
                var smartTagObservable = SmartTagObservableFactory.GetSmartTagObservable(_context.ObservableDevice.Users, smartTag);
                AddInitializableElement<SmartTagPastilleViewModel, SmartTagObservable>(smartTagObservable, true);
            }
            catch (MissingFieldException e)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(e.Message)));
            }
        }

        /// <summary>
        /// Same pattern with the remote controller service; the device type is passed to the
        /// factory.
        /// </summary>
        private void AddRemoteController(WirelessDevice wirelessDevice)
        {
            try
            {
                wirelessDevice.Number = _remoteControllerService.GetFirstIndex();
                var remoteController = RemoteControllerFactory.GetRemoteController(wirelessDevice, _context.ObservableDevice.Type);
                var remoteControllerObservable = new RemoteControllerObservable(remoteController, _context.ObservableDevice.Users);
                AddInitializableElement<RemoteControllerViewModel, RemoteControllerObservable>(remoteControllerObservable, true);
            }
            catch (MissingFieldException e)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(e.Message)));
            }
        }

        /// <summary>
        /// True when the context already holds an object of the same kind with the same Id. Types
        /// not listed return false and are never rejected.
        /// </summary>
        private bool CheckIfIdUsed(object element)
        {
            if (element is WirelessInputObservable wirelessInput)
            {
                return _context.ObservableDevice.WirelessInputs.Any(e => e is IInput inputObservable && inputObservable.Id == wirelessInput.Id);
            }
            if (element is CpxWirelessOutputObservable wirelessOutput)
            {
                return _context.ObservableDevice.WirelessOutputs.Any(e => e is IOutput outputObservable && outputObservable.Id == wirelessOutput.Id);
            }
            if (element is RemoteControllerObservable remoteController)
            {
                return _context.ObservableDevice.RemoteControllers.Any(e => e is IUserAssignableWirelessDevice remoteControllerObservable && remoteControllerObservable.Id == remoteController.Id);
            }
            if (element is SmartTagObservable smartTag)
            {
                return _context.ObservableDevice.SmartTags.Any(e => e is IUserAssignableWirelessDevice smartTagObservable && smartTagObservable.Id == smartTag.Id);
            }
            if (element is CpxWiredInputObservable inputObservable)
            {
                return _context.ObservableDevice.WiredInputs.Any(e => e is IInput input && input.Id == inputObservable.Id);
            }
            if (element is CpxWiredOutputObservable outputObservable)
            {
                return _context.ObservableDevice.WiredOutputs.Any(e => e is IOutput output && output.Id == outputObservable.Id);
            }

            return false;
        }

        /// <summary>
        /// Single entry point for new entries. With updateContext, an element whose id is already
        /// used is rejected by returning null. Otherwise the view model is created and initialized,
        /// the element is registered in the matching context collection, and the entry joins the
        /// master list.
        /// </summary>
        private BaseViewModel AddInitializableElement<TViewModel, TObservable>(TObservable element, bool updateContext = false)
            where TViewModel : class, IInitializableViewModel<TObservable>, IOrderedViewModel
            where TObservable : class
        {
            if (updateContext && CheckIfIdUsed(element))
            {
                return null;
            }

            var deviceViewModel = Mvx.IoCProvider.IoCConstruct<TViewModel>();
            deviceViewModel.Initialize(element);
            // Without updateContext the element is assumed to be in the context already, as in
            // Initialize.
            if (updateContext)
            {
                if (element is WirelessInputObservable wi)
                {
                    _context.ObservableDevice.WirelessInputs.Add(wi);
                }
                else if (element is CpxWirelessOutputObservable wo)
                {
                    _context.ObservableDevice.WirelessOutputs.Add(wo);
                }
                else if (element is RemoteControllerObservable rc)
                {
                    _context.ObservableDevice.RemoteControllers.Add(rc);
                }
                else if (element is SmartTagObservable st)
                {
                    _context.ObservableDevice.SmartTags.Add(st);
                }
                else if (element is CpxWiredInputObservable i)
                {
                    _context.ObservableDevice.WiredInputs.Add(i);
                }
                else if (element is CpxWiredOutputObservable o)
                {
                    _context.ObservableDevice.WiredOutputs.Add(o);
                }
            }
            // Context registration comes before the list add, because the add raises
            // CollectionChanged and the reorder's TEOL check reads the context. The Reorder
            // subscription lets the entry trigger OnReorder.
            deviceViewModel.Reorder += OnReorder;
            _zonesAndDevicesViewModels.Add(deviceViewModel as BaseViewModel);
            return deviceViewModel as BaseViewModel;
        }

        /// <summary>
        /// Selects the entry whose backing object is the same instance as item; a wireless input
        /// object is also looked up among keypads. Nothing happens when no entry matches.
        /// </summary>
        public void SelectListItem(object item)
        {
            BaseViewModel wantedItem = null;
            if (item is WirelessInputObservable wirelessInput)
            {
                wantedItem = _zonesAndDevicesViewModelsSortedAndFiltered.OfType<WirelessInputViewModel>().FirstOrDefault(wi => ReferenceEquals(wi.Input, wirelessInput));
                if (wantedItem == null)
                {
                    wantedItem = _zonesAndDevicesViewModelsSortedAndFiltered.OfType<WirelessKeypadViewModel>().FirstOrDefault(wi => ReferenceEquals(wi.Input, wirelessInput));
                }
            }
            else if (item is CpxWiredInputObservable wiredInput)
            {
                wantedItem = _zonesAndDevicesViewModelsSortedAndFiltered.OfType<WiredInputViewModel>().FirstOrDefault(wi => ReferenceEquals(wi.Input, wiredInput));
            }
            else if (item is CpxWirelessOutputObservable wirelessOutput)
            {
                wantedItem = _zonesAndDevicesViewModelsSortedAndFiltered.OfType<WirelessOutputViewModel>().FirstOrDefault(wo => ReferenceEquals(wo.Output, wirelessOutput));
            }
            else if (item is CpxWiredOutputObservable output)
            {
                wantedItem = _zonesAndDevicesViewModelsSortedAndFiltered.OfType<WiredOutputViewModel>().FirstOrDefault(wo => ReferenceEquals(wo.Output, output));
            }
            else if (item is SmartTagObservable smartTag)
            {
                wantedItem = _zonesAndDevicesViewModelsSortedAndFiltered.OfType<SmartTagPastilleViewModel>().FirstOrDefault(st => ReferenceEquals(st.SmartTag, smartTag));
            }
            else if (item is RemoteControllerObservable remote)
            {
                wantedItem = _zonesAndDevicesViewModelsSortedAndFiltered.OfType<RemoteControllerViewModel>().FirstOrDefault(rc => ReferenceEquals(rc.RemoteController, remote));
            }

            if (wantedItem != null)
            {
                ChangeSelectedItem(wantedItem);
            }
        }

        /// <summary>
        /// Rebuilds the device's collections from the entries, then resets the configuration of
        /// every line and slot that no entry uses.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            var deviceData = _context.ObservableDevice;

            // Only CPX devices have their wireless collections cleared; the wired collections are
            // cleared for any device.
            if (device is ICpxDevice cpxDevice)
            {
                cpxDevice?.WirelessInputs?.Clear();
                cpxDevice?.WirelessOutputs?.Clear();
                cpxDevice?.SmartTags?.Clear();
                cpxDevice?.RemoteControllers?.Clear();
            }

            device?.WiredInputs?.Clear();
            device?.WiredOutputs?.Clear();
            // Each entry implementing IContextUpdater writes its own data back into the emptied
            // collections.
            foreach (var contextUpdater in _zonesAndDevicesViewModels.OfType<IContextUpdater>())
            {
                contextUpdater.UpdateContext(device);
            }

            // Input ids below the wired count are treated as wired. With 16 wired and 32 wireless
            // inputs, ids 0 to 47 are checked and 0 to 15 count as wired.
            var inputsAmount = device.Counts.WirelessInputs + device.Counts.WiredInputs;
            for (short id = 0; id < inputsAmount; id++)
            {
                if (_zonesAndDevicesViewModels.Any(e => e is WirelessInputViewModel wireless && wireless.Input.Id == id) ||
                    _zonesAndDevicesViewModels.Any(e => e is WiredInputViewModel wired && wired.Input.Id == id))
                {
                    continue;
                }
                // A wireless output holds an input line only when the device supports sirens with
                // zones.
                if (device.Properties.Support.WirelessSirenWithZones
                    && _zonesAndDevicesViewModels.Any(e => e is WirelessOutputViewModel wo && wo.Output.WirelessDevice.Number == id))
                {
                    continue;
                }

                if (_zonesAndDevicesViewModels.Any(e => e is WirelessKeypadViewModel km && km.Input.Id == id))
                {
                    continue;
                }
                if (_context.ObservableDevice.SmartDevices.OfType<ISmartDeviceInput>().Any(e => e.LineIn == id))
                {
                    continue;
                }

                // Sensitivity is reset only for wired ids, and the mode value differs between
                // wired and wireless ids.
                if (id < device.Counts.WiredInputs)
                {
                    _memoryMapService.SetParam<CpxInputSensitivity>(device.Config, 0, id);
                }

                _memoryMapService.SetParam<CpxInputDelay>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxInputOptions>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxInputMode>(device.Config, (byte)(id < device.Counts.WiredInputs ? 0 : 0x40), id);
                _memoryMapService.SetParam<CpxInputResponseType>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxInputInterlockingDisruptions>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxInputName>(device.Config, "", id);
                // Options are read back after the reset and written with IsDisabled set, so every
                // free line ends up disabled.
                var options = _memoryMapService.GetParam<CpxInputOptions>(device.Config, id);
                options.IsDisabled = true;
                _memoryMapService.SetParam(device.Config, options);
            }

            var outputsAmount = device.Counts.WirelessOutputs;
            // Wireless output slots with no entry of that id are reset. Unlike wired outputs,
            // their options are written back without a disabled flag.
            for (short id = 0; id < outputsAmount; id++)
            {
                if (_zonesAndDevicesViewModels.Any(e => e is WirelessOutputViewModel wo && wo.Output.Id == id))
                {
                    continue;
                }
                _memoryMapService.SetParam<CpxWirelessOutputOptions>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxWirelessOutputDuration>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxWirelessOutputType>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxWirelessOutputName>(device.Config, "", id);
                var options = _memoryMapService.GetParam<CpxWirelessOutputOptions>(device.Config, id);
                _memoryMapService.SetParam(device.Config, options);
            }

            outputsAmount = device.Counts.WiredOutputs;
            // Free wired output slots are reset and disabled the same way as free input lines.
            for (short id = 0; id < outputsAmount; id++)
            {
                if (_zonesAndDevicesViewModels.Any(e => e is WiredOutputViewModel wo && wo.Output.Id == id))
                {
                    continue;
                }
                _memoryMapService.SetParam<CpxOutputOptions>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxOutputDuration>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxOutputType>(device.Config, 0, id);
                _memoryMapService.SetParam<CpxOutputName>(device.Config, "", id);
                var options = _memoryMapService.GetParam<CpxOutputOptions>(device.Config, id);
                options.IsDisabled = true;
                _memoryMapService.SetParam(device.Config, options);
            }

            // The remote slot count comes from the context's device, not the passed one. Every
            // slot with no remote in the context gets user NotAssigned and the default functions
            // Arm, Disarm, SilentAlarm and Alarm on buttons 0 to 3.
            var remotesWithOldZonesCount = deviceData.Counts.RemoteControllers;
            var remoteWithOldZonesExists = new Dictionary<uint, bool>(remotesWithOldZonesCount);
            for (uint id = 0; id < remotesWithOldZonesCount; id++)
            {
                remoteWithOldZonesExists[id] = false;
            }
            foreach (var remote in deviceData.RemoteControllers)
            {
                // Remote ids at or above the count are only recorded and never reset.
                remoteWithOldZonesExists[remote.Id] = true;
            }
            for (uint id = 0; id < remotesWithOldZonesCount; id++)
            {
                if (!remoteWithOldZonesExists[id])
                {
                    var param = _memoryMapService.GetParam<CpxRemoteControllerUserNumber>(device.Config, (int)id);
                    param.Value = RemoteControllerFactory.NotAssigned;
                    _memoryMapService.SetParam(device.Config, param);

                    var buttonsParam = _memoryMapService.GetParam<CpxRemoteControllerButtons>(device.Config, (int)id);
                    buttonsParam.SetValue(0, (byte)ButtonFunction.Arm.Value);
                    buttonsParam.SetValue(1, (byte)ButtonFunction.Disarm.Value);
                    buttonsParam.SetValue(2, (byte)ButtonFunction.SilentAlarm.Value);
                    buttonsParam.SetValue(3, (byte)ButtonFunction.Alarm.Value);
                    _memoryMapService.SetParam(device.Config, buttonsParam);
                }
            }

            _logger.Info($"{this} updated context");
        }
    }
}
