/*
 * Keeps two lists of view models for a device's wired lines: an editable list of bidirectional
 * input/output lines and a static list of wired-line view models, both rebuilt from the observable
 * device whenever a NewConfigurationMessage arrives. Every change to either list goes through
 * OnInputsOutputsChanged, which re-sorts both lists by OrderKey and rebuilds group headers, or on
 * a removal only rebuilds the headers; _suppressSorting silences this during bulk loads and
 * removals. Selection is tracked per list, and a selection in one list clears the other.
 * UpdateContext writes the lists back into a device and its memory map, including line flags and
 * output phone number records.
 */
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Models;
using GaltaLio.Models.NewZoneOrDevice;
using GaltaLio.Interfaces;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using VALNOTEC.Config.Two.Core.Messages;
using System;
using GaltaLio.DataContext;
using GaltaLio.Services;
using BrabeTia.MvvmApp.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Parameters;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Interfaces.OtherActions;
using static GaltaLio.Domain.Inputs.InputBitValue;
using GaltaLio.Factories;
using GaltaLio.Utils;
using GaltaLio.Resources;
using GaltaLio.Domain.Outputs;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Implements the context, selection and add/remove contracts for the inputs/outputs page by
    /// delegating to the two collections below.
    /// </summary>
    public class InputsOutputsDynamicViewModel : 
        BaseViewModel, 
        IContextUpdater, 
        IListItemSelector,
        IListSelectedItemViewDisplayer,
        IAddRemoveModel
    {
        private BaseViewModel _selectedItem;
        private int _selectedIndex;
        private int _selectedIndexStatic;
        /// <summary>
        /// Editable bidirectional lines. The field is swapped for new instances by sorting and
        /// header rebuilding, so never keep a reference to an old instance.
        /// </summary>
        private ObservableCollection<BaseViewModel> _inputsOutputsViewModels;
        /// <summary>
        /// Static lines, created only through AddInitializableElement; they do not take part in the
        /// line limit or in the configured/output flags.
        /// </summary>
        private ObservableCollection<BaseViewModel> _inputsOutputsViewModelsStatic;
 
        private readonly IDataContext _context;
        private readonly IMemoryMapService _memoryMapService;
        /// <summary>
        /// While true, collection changes trigger neither sorting nor header rebuilding, so bulk
        /// edits do a single rebuild at the end.
        /// </summary>
        private bool _suppressSorting;
        /// <summary>
        /// First line id of the bidirectional range that UpdateContext clears when unused;
        /// Initialize resets it to 0.
        /// </summary>
        private int _firstBidirectionalIndex;

        public BaseViewModel SelectedItem
        {
            get => _selectedItem;
            set => SetProperty(ref _selectedItem, value);
        }

        public int SelectedIndex
        {
            get => _selectedIndex;
            set
            {
                // If this thin is selected, amd there is other item from static collection selected, deselect static
                if (value >= 0)
                {
                    SelectedIndexStatic = -1;
                }
                // SavedIndex keeps the last index written by either list, including -1. It is set
                // after the other list is cleared, so that clearing does not overwrite it.
                SavedIndex = value;
                SetProperty(ref _selectedIndex, value);
            }
        }

        public int SelectedIndexStatic
        {
            get => _selectedIndexStatic;
            set
            {
                if (value >= 0)
                {
                    // Mirror of the SelectedIndex setter. Writing -1 into the other list does not
                    // recurse further, because the guard only runs for values of 0 or more.
                    SelectedIndex = -1;
                }
                SavedIndex = value;
                SetProperty(ref _selectedIndexStatic, value);
            }
        }

        public ObservableCollection<BaseViewModel> InputsOutputsViewModels
        {
            get => _inputsOutputsViewModels;
            set => SetProperty(ref _inputsOutputsViewModels, value);
        }

        public ObservableCollection<BaseViewModel> InputsOutputsViewModelsStatic
        {
            get => _inputsOutputsViewModelsStatic;
            set => SetProperty(ref _inputsOutputsViewModelsStatic, value);
        }

        /// <summary>
        /// Set to true by AddInputOutputCommand; this class never sets it back to false.
        /// </summary>
        public bool AddedItem { get; set; }

        /// <summary>
        /// Set to true by ViewAppearing and RemovedElementsCommand; this class never sets it back
        /// to false.
        /// </summary>
        public bool RemovedItem { get; set; }

        public int SavedIndex { get ; set ; }

        public DeviceSupportedProperties Support { get; set; }

        public override string Title => Resource.InputsOutputs;

        public bool IsMultiList { get; set; } = true;

        /// <summary>
        /// The selection setters run before the collections exist, which works because they never
        /// touch the collections. The subscriptions are stored in the base class token list so they
        /// stay alive with this view model.
        /// </summary>
        public InputsOutputsDynamicViewModel(IDataContext context, IMemoryMapService memoryMapService) 
        {
            _context = context;
            _memoryMapService = memoryMapService;
            SelectedIndex = -1;
            SelectedIndexStatic = -1;
            CreateObservableCollections();
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<PartitionsChangedMessage>(PartitionsChanged));
        }

        /// <summary>
        /// Partition changes can alter what each line shows, so every child view model is
        /// refreshed.
        /// </summary>
        private void PartitionsChanged(PartitionsChangedMessage obj)
        {
            ViewAppearing();
        }

        /// <summary>
        /// Accepts either one BaseViewModel or a multi-selection collection. Anything that is not a
        /// BaseViewModel must be an ICollection&lt;object&gt;, or the cast throws. Navigation
        /// happens only when exactly one view model is selected; no match or several matches clear
        /// SelectedItem instead.
        /// </summary>
        public async void SetContentCommand(object viewModel)
        {

            if (viewModel == null)
            {
                return;
            }

            // Single
            if (viewModel is BaseViewModel viewModelItem)
            {
                viewModelItem.ViewAppearing();
                await _navigationService.Navigate(viewModelItem);
                return;
            }

            // Multiple
            var enumerator = ((ICollection<object>)viewModel).Where(e => e is BaseViewModel).Cast<BaseViewModel>();
            if (enumerator.Any())
            {
                if (enumerator.Count() > 1)
                {
                    SelectedItem = null;
                } 
                else
                {
                    enumerator.ElementAt(0).ViewAppearing();
                    await _navigationService.Navigate(enumerator.ElementAt(0));
                }
            }
            else
            {
                SelectedItem = null;
            }
        }


        /// <summary>
        /// Assigns the fields directly, so no property-changed notification is raised. The
        /// constructor and Clear rely on this, and later rebuilds publish the lists through the
        /// properties.
        /// </summary>
        private void CreateObservableCollections()
        {
            _inputsOutputsViewModels = new ObservableCollection<BaseViewModel>();
            _inputsOutputsViewModels.CollectionChanged += OnInputsOutputsChanged;

            _inputsOutputsViewModelsStatic = new ObservableCollection<BaseViewModel>();
            _inputsOutputsViewModelsStatic.CollectionChanged += OnInputsOutputsChanged;
        }

        /// <summary>
        /// Refreshes every child in both lists, so callers such as PartitionsChanged and
        /// OnArmingPartitionChange need only call this.
        /// </summary>
        public override void ViewAppearing()
        {
            base.ViewAppearing();

            RemovedItem = true;
            foreach (BaseViewModel inputOutput in InputsOutputsViewModels)
            {
                inputOutput.ViewAppearing();
            }

            foreach (BaseViewModel inputOutput in _inputsOutputsViewModelsStatic)
            {
                inputOutput.ViewAppearing();
            }
        }

        /// <summary>
        /// A Remove leaves the remaining order intact, so only the group headers are rebuilt. Add,
        /// Replace, Move and Reset all re-sort. Initialize calls this directly with Reset to do one
        /// rebuild after a bulk load.
        /// </summary>
        private void OnInputsOutputsChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            if (_suppressSorting)
            {
                return;
            }

            if (e.Action == System.Collections.Specialized.NotifyCollectionChangedAction.Remove)
            {
                UpdateFilteredCollection();
            }
            else
            {
                OnReorder();
            }
        }
        /// <summary>
        /// Every item gets a new ModelGroup carrying the distinct group ids of its own list, so
        /// group headers reflect the current contents. The public properties are then replaced with
        /// new collection instances, which raises change notification for the whole list, and the
        /// CollectionChanged handler is hooked on the new instances.
        /// </summary>
        private void UpdateFilteredCollection()
        {
            // Example: editable items with group ids 1, 1 and 3 each get usedGroups {1, 3}. The
            // static list gets its own set of ids below, so headers in one list ignore groups that
            // appear only in the other.
            IEnumerable<long> groupIds = _inputsOutputsViewModels
                .Cast<IGroupedModel>()
                .Select(d => d.Group.GroupId)
                .Distinct();

            for (int i = 0; i < _inputsOutputsViewModels.Count; i++)
            {
                var d = _inputsOutputsViewModels[i] as IGroupedModel;

                d.Group = new ModelGroup(
                    groupId: d.Group.GroupId,
                    groupTitle: d.Group.GroupTitle,
                    usedGroups: groupIds
                );
            }

            // Setting the property replaces the field with a copy and raises change notification.
            // The handler is then attached to the new instance; the old instance is no longer
            // referenced by the field.
            InputsOutputsViewModels = new ObservableCollection<BaseViewModel>(_inputsOutputsViewModels);
            _inputsOutputsViewModels.CollectionChanged += OnInputsOutputsChanged;

            IEnumerable<long> groupIdsStatic = _inputsOutputsViewModelsStatic
                .Cast<IGroupedModel>()
                .Select(d => d.Group.GroupId)
                .Distinct();

            for (int k = 0; k < _inputsOutputsViewModelsStatic.Count; k++)
            {
                var d = _inputsOutputsViewModelsStatic[k] as IGroupedModel;

                d.Group = new ModelGroup(
                    groupId: d.Group.GroupId,
                    groupTitle: d.Group.GroupTitle,
                    usedGroups: groupIdsStatic
                );
            }

            InputsOutputsViewModelsStatic = new ObservableCollection<BaseViewModel>(_inputsOutputsViewModelsStatic);
            _inputsOutputsViewModelsStatic.CollectionChanged += OnInputsOutputsChanged;
        }

        /// <summary>
        /// Called from child Reorder events, role changes and collection changes. It checks the
        /// flag again because children can raise Reorder directly.
        /// </summary>
        private void OnReorder()
        {
            if (_suppressSorting)
            {
                return;
            }
            CreateSortedCollection();
            UpdateFilteredCollection();
        }

        private void OnRoleChange(WiredInputOutputTransmitterViewModel sender)
        {
            OnReorder();
        }

        /// <summary>
        /// Each bidirectional line disconnects the devices tied to the partition id before the page
        /// refreshes.
        /// </summary>
        private void OnArmingPartitionChange(short id)
        {
            foreach(var input in _inputsOutputsViewModels.OfType<WiredInputOutputTransmitterViewModel>())
            {
                input.DisconnectDevicesForPartition(id);
            }
            ViewAppearing();
        }

        /// <summary>
        /// Only items that implement IOrderedViewModel&lt;uint&gt; survive the rebuild; any others
        /// are dropped from both lists. The editable list is stored without notification or a
        /// handler because OnReorder always calls UpdateFilteredCollection next, which publishes it
        /// and hooks its events.
        /// </summary>
        private void CreateSortedCollection()
        {
            var enumerator = _inputsOutputsViewModels.OfType<IOrderedViewModel<uint>>()
                .OrderBy(k => k.OrderKey)
                .Cast<BaseViewModel>();
            _inputsOutputsViewModels = new ObservableCollection<BaseViewModel>(enumerator);

            var enumeratorStatic = _inputsOutputsViewModelsStatic.OfType<IOrderedViewModel<uint>>()
                .OrderBy(k => k.OrderKey)
                .Cast<BaseViewModel>();
            InputsOutputsViewModelsStatic = new ObservableCollection<BaseViewModel>(enumeratorStatic);
        }

        /// <summary>
        /// Sorting is suppressed for the whole load, so each Add does not re-sort; one Reset event
        /// at the end sorts and builds the headers once.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            _suppressSorting = true;
            Clear();
            Support = _context.CurrentContext.Properties.Support;
            var o = _context.ObservableDevice;

            _firstBidirectionalIndex = 0;
            foreach (var input in o.WiredInputs.Cast<WiredInputTransmitterObservable>())
            {
                // When StaticWiredInputs is above 0, inputs whose id is at or above it become
                // static lines. Example: StaticWiredInputs = 4 makes ids 0 to 3 bidirectional and
                // 4 and up static. When it is 0, every input is bidirectional.
                if (o.Counts.StaticWiredInputs > 0 && input.Id >= o.Counts.StaticWiredInputs)
                {
                    AddInitializableElement<WiredInputTransmitterViewModel, WiredInputTransmitterObservable>(input);
                }
                else
                {
                    CreateInputOutput(input.Id, input, null, false);
                }
            }


            // Every wired output becomes a bidirectional line in the output role.
            foreach (var output in o.WiredOutputs.Cast<WiredOutputTransmitterObservable>())
            {
                CreateInputOutput((short)output.Id, null, output, true);
            }

            _suppressSorting = false;
            OnInputsOutputsChanged(this, new System.Collections.Specialized.NotifyCollectionChangedEventArgs(System.Collections.Specialized.NotifyCollectionChangedAction.Reset));
            // The selection is reset after the rebuild, so indices from the old configuration do
            // not point into the new lists.
            SelectedIndex = -1;
            SelectedIndexStatic = -1;
            SelectedItem = null;
            ViewAppearing();
        }
        /// <summary>
        /// Disposes every child in both lists before dropping them, then starts from empty
        /// collections with handlers attached.
        /// </summary>
        private void Clear()
        {
            foreach (var line in _inputsOutputsViewModels)
            {
                line.Dispose();
            }
            foreach (var line in _inputsOutputsViewModelsStatic)
            {
                line.Dispose();
            }
            CreateObservableCollections();
            SelectedItem = null;
        }
        /// <summary>
        /// Collects matches from both lists into one group headed by the page title. The group is
        /// added to the message even when nothing matched.
        /// </summary>
        private void Search(SearchMessage message)
        {
            var searchedElements = new SearchedElementsGroup
            {
                Header = Title
            };
            foreach (var IO in this._inputsOutputsViewModels)
            {
                if (IO is ISearchViewModel searchViewModel)
                    searchViewModel.Search(this, message, searchedElements);
            }

            foreach (var IO in this._inputsOutputsViewModelsStatic)
            {
                if (IO is ISearchViewModel searchViewModel)
                    searchViewModel.Search(this, message, searchedElements);
            }
            message.SearchElementsGroups.Add(searchedElements);
        }
        /// <summary>
        /// Rebuilds the device's wired inputs and outputs from the view models and writes per-line
        /// flags into the memory map. Editable lines go first, then static inputs, so device input
        /// order follows that.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            var memoryMap = device.Config;

            device?.WiredInputs.Clear();
            device?.WiredOutputs.Clear();

            var bidirectionalIndexes = new List<int>
                (Enumerable.Range(_firstBidirectionalIndex, device.Counts.BidirectionalInputsOutputs));

            var lineIsConfigured = _memoryMapService.GetParam<TransmitterLineIsConfigured>(memoryMap);
            var lineIsOutput = _memoryMapService.GetParam<TransmitterLineIsOutput>(memoryMap);

            foreach (var iObject in this._inputsOutputsViewModels.OfType<IContextUpdater>())
            {
                // The child writes its own settings to the device before this method records the
                // line's flags and adds its input or output.
                iObject.UpdateContext(device);
                if (iObject is WiredInputOutputTransmitterViewModel viewModel)
                {
                    bidirectionalIndexes.Remove(viewModel.Id);
                    lineIsConfigured.Set(viewModel.Id, true);

                    if (viewModel.LineRoleIsOutput)
                    {
                        device?.WiredOutputs.Add(
                            OutputFactory.GetTransmitterWiredOutput(
                                viewModel.WiredOutputViewModel.Output));

                        lineIsOutput.Set(viewModel.Id, true);
                    }
                    else
                    {
                        device?.WiredInputs.Add(
                            InputFactory.GetTransmitterWiredInput(
                                viewModel.WiredInputViewModel.Input));
                        lineIsOutput.Set(viewModel.Id, false);
                    }
                }
            }

            foreach (var id in bidirectionalIndexes)
            {
                lineIsConfigured.Set(id, false);
                lineIsOutput.Set(id, false);
            }

            // The flag parameters are changed in memory and only take effect when written back
            // here.
            _memoryMapService.SetParam(memoryMap, lineIsConfigured);
            _memoryMapService.SetParam(memoryMap, lineIsOutput);

            var createOutputPhoneNumbers
                = _memoryMapService.GetDtaParam<TransmitterWiredOutputActivePhoneNumbers>(memoryMap, false);

            var activationPhoneNumbers
                = _memoryMapService.GetDtaParam<TransmitterWiredOutputActivationPhoneNumbers>(memoryMap, false);

            // Both phone number records are rebuilt from scratch on each update, so lines that
            // were removed or had their role changed leave no stale entries.
            createOutputPhoneNumbers.PhoneNumbers.Clear();
            activationPhoneNumbers.Messages.Clear();

            foreach (var iObject in _inputsOutputsViewModels.OfType<WiredInputOutputTransmitterViewModel>())
            {
                var outputViewModel = iObject.WiredOutputViewModel;

                // Only output-role lines whose output has IsActivePhoneNumber set contribute
                // entries.
                if (iObject.LineRoleIsOutput
                    && outputViewModel != null
                    && outputViewModel.Output != null
                    && outputViewModel.Output.IsActivePhoneNumber)
                {
                    // One message and one option entry are added per phone number slot, so
                    // ActivatePhoneNumbers must hold at least WiredOutputPhoneNumbers items.
                    // Example: with 2 slots, output id 5 adds two converted messages (slots 0 and
                    // 1) and two options, each with OutputIds {5}. With a single slot the number
                    // is stored unconverted.
                    for (int i = 0; i < device.Counts.WiredOutputPhoneNumbers; i++)
                    {
                        activationPhoneNumbers.Messages.Add(
                            device.Counts.WiredOutputPhoneNumbers > 1 ?
                            Functions.PhoneNumberToEC1Format(outputViewModel.Output.ActivatePhoneNumbers[i], outputViewModel.Output.Id, i) :
                            outputViewModel.Output.ActivatePhoneNumbers[i]);

                        createOutputPhoneNumbers.PhoneNumbers.Add(new TransmitterWiredOutputActivePhoneNumbers.PhoneNumberOptions
                        {
                            Something1 = 0,
                            Count = 1,
                            Something3 = 0,
                            Something4 = 1,
                            OutputIds = new List<byte> { (byte)outputViewModel.Output.Id }
                        });
                    }

                }
            }
            _memoryMapService.SetDtaParam(memoryMap, createOutputPhoneNumbers);
            _memoryMapService.SetDtaParam(memoryMap, activationPhoneNumbers);

            // Static lines only update their own part of the device. Static inputs are also
            // appended to the device inputs; static outputs are not added here.
            foreach (var iObject in this._inputsOutputsViewModelsStatic.OfType<IContextUpdater>())
            {
                iObject.UpdateContext(device);
                if (iObject is WiredInputTransmitterViewModel viewModel)
                {
                    device?.WiredInputs.Add(
                           InputFactory.GetTransmitterWiredInput(viewModel.Input));
                }
            }

            _logger.Info($"{this} updated context");
        }

        /// <summary>
        /// Navigates first, then syncs the indices. The editable list is searched first; an item
        /// found in neither list leaves both indices at -1.
        /// </summary>
        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            SetContentCommand(viewModel);

            var index = _inputsOutputsViewModels.IndexOf(viewModel);
            // If not found in editable collection, look at static collection
            if (index == -1)
            {
                SelectedIndex = -1;
                SelectedIndexStatic = _inputsOutputsViewModelsStatic.IndexOf(viewModel);             
            }
            else
            {
                SelectedIndex = index;
                SelectedIndexStatic = -1;
            }
        }

        /// <summary>
        /// Accepts either a line view model or an observable input/output and resolves an
        /// observable to the view model that wraps it, checking the editable list before the static
        /// one. Any other type, or an observable with no owner, is ignored.
        /// </summary>
        public void SelectListItem(object item)
        {
            BaseViewModel viewModel = null;
            switch (item)
            {
                case WiredInputOutputTransmitterViewModel io:
                    viewModel = io;
                    break;
                case WiredInputTransmitterObservable wiredInput:
                    viewModel = _inputsOutputsViewModels.OfType<WiredInputOutputTransmitterViewModel>().
                        FirstOrDefault(wi => wi.WiredInputViewModel.Input == wiredInput);
                    if (viewModel == null)
                    {
                        viewModel = _inputsOutputsViewModelsStatic.OfType<WiredInputTransmitterViewModel>().
                        FirstOrDefault(wi => wi.Input == wiredInput);
                    }
                    break;
                case WiredOutputTransmitterObservable wiredOutput:
                    viewModel = _inputsOutputsViewModels.OfType<WiredInputOutputTransmitterViewModel>().
                        FirstOrDefault(wi => wi.WiredOutputViewModel.Output == wiredOutput);
                    if (viewModel == null)
                    {
                        viewModel = _inputsOutputsViewModelsStatic.OfType<WiredOutputTransmitterViewModel>().
                        FirstOrDefault(wi => wi.Output == wiredOutput);
                    }
                    break;
            }

            if (viewModel != null)
            {
                ChangeSelectedItem(viewModel);
            }
        }

        /// <summary>
        /// The editable list may not grow past BidirectionalInputsOutputs; at the limit a snackbar
        /// is shown and no dialog opens.
        /// </summary>
        public async void AddInputOutputCommand()
        {
            if(_inputsOutputsViewModels.Count >= _context.CurrentContext.Counts.BidirectionalInputsOutputs)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.LinesLimitHasBeenReached)));
                return;
            }
            var viewModel = Mvx.IoCProvider.IoCConstruct<AddLineBidirectionalDialogViewModel>();

            // The dialog returns the new line's number and role, or null when cancelled.
            var data = await _navigationService.Navigate<InputsOutputsDynamicViewModel, NewBidirectionalLine>(viewModel, this);
            if (data == null)
            {
                return;
            }

            // The new line is added to the context before being re-sorted and selected, so its
            // data exists when its view appears.
            var input = CreateInputOutput(data.LineNumber, null, null, data.IsRoleOutput);
            input.AddToContext();
            OnRoleChange(input);
            SelectListItem(input);
            AddedItem = true;
        }

        /// <summary>
        /// Handlers are attached before Initialize, so events raised during initialization already
        /// reach this page. Adding to the list re-sorts immediately unless _suppressSorting is set.
        /// </summary>
        private WiredInputOutputTransmitterViewModel CreateInputOutput(short id, WiredInputTransmitterObservable inputObservable, WiredOutputTransmitterObservable outputObservable, bool isOutputRole)
        {
            var viewModel = Mvx.IoCProvider.IoCConstruct<WiredInputOutputTransmitterViewModel>();
            viewModel.Reorder += OnReorder;
            viewModel.RoleChanged += OnRoleChange;
            viewModel.ArmingPartitionChanged += OnArmingPartitionChange;
            viewModel.Initialize(id, inputObservable, outputObservable, isOutputRole);

            _inputsOutputsViewModels.Add(viewModel);

            return viewModel;
        }

        /// <summary>
        /// The argument must be an IEnumerable of BaseViewModel. Nothing is removed unless the user
        /// confirms the whole batch in one dialog.
        /// </summary>
        public async void RemoveElementsCommand(object elements)
        {
            if (elements == null)
            {
                return;
            }

            var modelsCollection = ((System.Collections.IEnumerable)elements).Cast<BaseViewModel>().ToArray();
            if (modelsCollection.Length == 0)
            {
                return;
            }

            var dialogViewModel = DialogAssistant.AskUser(DialogType.RemoveItems, modelsCollection.Length);
            var result = await _navigationService.Navigate<DialogResult>(dialogViewModel);
            if (result == DialogResult.Cancel)
            {
                return;
            }

            _suppressSorting = true;
            var selectedIndex = SelectedIndex;
            foreach (var viewModel in modelsCollection)
            {
                // After the loop this holds the index the last removed item had at its removal,
                // which is then used as the next selection.
                selectedIndex = _inputsOutputsViewModels.IndexOf(viewModel);
                await RemoveSingleElementCommand(viewModel, false);
            }
            RemovedItem = true;
            _suppressSorting = false;
            // Sorting was suppressed, so the group headers are rebuilt once for the whole batch.
            UpdateFilteredCollection();


            if (_inputsOutputsViewModels.Count > 0)
            {
                // Remove object was the last in the list, decrease index by one to select next last element
                if(_inputsOutputsViewModels.Count == selectedIndex)
                {
                    selectedIndex--;
                }
                SelectedIndex = selectedIndex;
            } else
            {
                SelectedIndex = -1;
                // With no editable lines left, selection moves to the first static line, or is
                // cleared when that list is empty as well.
                if(_inputsOutputsViewModelsStatic.Count > 0)
                {
                    SelectedIndexStatic = 0;
                } else
                {
                    SelectedItem = null;
                }
            }
        }

        /// <summary>
        /// Returns false only when the user declines the dialog. Bulk removal passes false because
        /// it has already asked once.
        /// </summary>
        public async Task<bool> RemoveSingleElementCommand(BaseViewModel viewModel, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                RemoveItemsDialogViewModel dialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var result = await _navigationService.Navigate<int, bool>(dialogViewModel,1);
                if (!result )
                {
                    return false;
                }
            }
 
            // Context-bound items release their device data before the view model itself is
            // disposed.
            if (viewModel is IContextDisposableViewModel context)
            {
                context.ContextDispose();
            }
            viewModel.Dispose();

            // Removes from the editable list only. Unless sorting is suppressed, this raises a
            // Remove event, which rebuilds the headers without re-sorting.
            _inputsOutputsViewModels.Remove(viewModel);
            return true;
        }

        /// <summary>
        /// Builds an input with one partition entry per device partition, all set to false, wrapped
        /// in an observable bound to the current context.
        /// </summary>
        private WiredInputTransmitterObservable GetDefaultInput(short id)
        {
            var device = _context.CurrentContext;
            var newElement = InputFactory.GetTransmitterWiredInput(id);
            for (short i = 0; i < device.Counts.Partitions; i++)
            {
                newElement.Partitions.Add(i, false);
            }
            return new WiredInputTransmitterObservable(_context.CurrentContext, newElement);
        }

        /// <summary>
        /// Creates a static line. With updateContext, a duplicate id returns null before anything
        /// is built; otherwise the observable is added to the device after initialization. Only
        /// Reorder is wired, so static lines raise no role or partition events here.
        /// </summary>
        private BaseViewModel AddInitializableElement<TViewModel, TObservable>(TObservable element, bool updateContext = false)
            where TViewModel : class, IInitializableViewModel<TObservable>, IOrderedViewModel<uint>
            where TObservable : class
        {
            if (updateContext)
            {
                if (CheckIfIdUsed(element))
                {
                    return null;
                }
            }
            var viewModel = Mvx.IoCProvider.IoCConstruct<TViewModel>();
            viewModel.Initialize(element);
            if (updateContext)
            {
                // Make sure memory map and observable have the same line
                if (element is WiredInputTransmitterObservable input)
                {
                    _context.ObservableDevice.WiredInputs.Add(input);
                } else if (element is WiredOutputTransmitterObservable output)
                {
                    _context.ObservableDevice.WiredOutputs.Add(output);
                }
            }
            viewModel.Reorder += OnReorder;
            _inputsOutputsViewModelsStatic.Add(viewModel as BaseViewModel);

            return viewModel as BaseViewModel;
        }

        /// <summary>
        /// Compares ids only within the same kind, inputs against inputs and outputs against
        /// outputs; any other object counts as unused.
        /// </summary>
        private bool CheckIfIdUsed(object element)
        {
            if (element is WiredInputTransmitterObservable inputObservable)
            {
                return _context.ObservableDevice.WiredInputs.Any(e => e.Id == inputObservable.Id);
            } else if (element is WiredOutputTransmitterObservable outputObservable)
            {
                return _context.ObservableDevice.WiredOutputs.Any(e => e.Id == outputObservable.Id);
            }
            return false;
        }
    }
}
