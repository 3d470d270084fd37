/*
 * Presents a transmitter's wired inputs and outputs as one list of child view models, and writes
 * that list back into a device and its memory-map parameters. On a new configuration it builds one
 * child per observable input and output, and it answers search requests by asking each child that
 * can search. Every change to the collection passes through OnInputsOutputsChanged, which either
 * re-sorts (inputs first, then outputs, each by OrderKey) or only refreshes the group data.
 * _suppressSorting is shared by these handlers so a bulk load is sorted once at the end instead of
 * after every add. UpdateContext rebuilds the device's input and output lists and the output
 * phone-number parameters from the children, in list order.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Domain.Outputs;
using GaltaLio.Factories;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;

using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;

using MvvmCross;
using MvvmCross.ViewModels;

using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.ViewModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class InputsOutputsTransmitterViewModel : BaseViewModel, IContextUpdater, IListItemSelector, IListSelectedItemViewDisplayer
    {
        #region Fields

        private BaseViewModel _selectedItem;
        private int _selectedIndex;
        private ObservableCollection<BaseViewModel> _inputsOutputsViewModels;

        private readonly IDataContext _context;
        private readonly IMemoryMapService _memoryMapService;

        /// <summary>
        /// While true, collection-change and reorder notifications are ignored; Initialize sets it
        /// around the bulk load and clears it before forcing a single sort.
        /// </summary>
        private bool _suppressSorting;

        #endregion

        #region Properties

        public BaseViewModel SelectedItem
        {
            get
            {
                return _selectedItem;
            }
            set
            {
                SetProperty(ref _selectedItem, value);
            }
        }

        public int SelectedIndex
        {
            get
            {
                return _selectedIndex;
            }
            set
            {
                // SavedIndex follows every assignment, including the -1 used to mean "nothing
                // selected", so it always matches the last index set.
                SavedIndex = value;
                SetProperty(ref _selectedIndex, value);
            }
        }

        public ObservableCollection<BaseViewModel> InputsOutputsViewModels
        {
            get
            {
                return _inputsOutputsViewModels;
            }
            set
            {
                SetProperty(ref _inputsOutputsViewModels, value);
            }
        }

        public int SavedIndex { get; set; }

        public bool IsMultiList { get; set; }

        public DeviceSupportedProperties Support { get; set; }

        #endregion

        #region Construct

        public InputsOutputsTransmitterViewModel(IDataContext context, IMemoryMapService memoryMapService)
        {
            _context = context;
            _memoryMapService = memoryMapService;

            SelectedIndex = -1;

            CreateObservableCollections();

            // The tokens are kept in _subscriptionTokens because MvvmCross drops a subscription
            // once its token is no longer referenced, and Weak references keep the messenger from
            // holding this view model alive.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvvmCross.Plugin.Messenger.MvxReference.Weak));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvvmCross.Plugin.Messenger.MvxReference.Weak));

            _subscriptionTokens.Add(_messenger.Subscribe<PartitionsChangedMessage>(PartitionsChanged, MvvmCross.Plugin.Messenger.MvxReference.Weak));
        }

        private void PartitionsChanged(PartitionsChangedMessage obj)
        {
            // Re-runs ViewAppearing on every child so each can refresh what it shows after the
            // partitions change.
            ViewAppearing();
        }

        /// <summary>
        /// A single BaseViewModel is shown at once; any other non-null argument is handled as a
        /// multi-selection collection, in which exactly one view model navigates to it, while
        /// several or none only clear SelectedItem.
        /// </summary>
        public async void SetContentCommand(object viewModel)
        {
            if (viewModel == null)
            {
                return;
            }

            var output = viewModel as BaseViewModel;
            if (output != null)
            {
                output.ViewAppearing();
                await _navigationService.Navigate(output);
                return;
            }

            var viewModels = ((ICollection<object>)viewModel).Where(e => e is BaseViewModel)
                .Cast<BaseViewModel>();

            if (viewModels.Any())
            {
                if (viewModels.Count() > 1)
                {
                    SelectedItem = null;
                }
                else
                {
                    viewModels.ElementAt(0).ViewAppearing();
                    await _navigationService.Navigate(viewModels.ElementAt(0));
                }
            }
            else
            {
                SelectedItem = null;
            }
        }

        #endregion

        /// <summary>
        /// The field is set directly, not through the property, so no property-change notification
        /// is raised here; the handler is attached so later adds and removes reach
        /// OnInputsOutputsChanged.
        /// </summary>
        private void CreateObservableCollections()
        {
            _inputsOutputsViewModels = new ObservableCollection<BaseViewModel>();
            _inputsOutputsViewModels.CollectionChanged += OnInputsOutputsChanged;
        }

        public override string Title { get { return Resource.InputsOutputs; } }

        #region Events

        public override void ViewAppearing()
        {
            base.ViewAppearing();

            foreach (var input in InputsOutputsViewModels)
            {
                input.ViewAppearing();
            }
        }

        private void OnInputsOutputsChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            if (_suppressSorting)
                return;

            // A removal cannot change the relative order of what remains, so only the group data
            // is refreshed; every other action (add, reset and so on) causes a full re-sort.
            if (e.Action == NotifyCollectionChangedAction.Remove)
            {
                UpdateFilteredCollection();
                return;
            }

            OnReorder();
        }

        private void UpdateFilteredCollection()
        {
            // Every element must implement IGroupedModel for this cast; the distinct group ids are
            // then handed to each element's rebuilt ModelGroup, keeping its own id and title.
            var groupIds = _inputsOutputsViewModels.Cast<IGroupedModel>().Select(d => d.Group.GroupId).Distinct();
            for (int i = 0; i < _inputsOutputsViewModels.Count; i++)
            {
                var device = _inputsOutputsViewModels[i] as IGroupedModel;
                device.Group = new ModelGroup(device.Group.GroupId, device.Group.GroupTitle, groupIds);
            }

            // Assigning through the property replaces the field and raises a change notification
            // so the view rebinds; the handler is then attached to this new collection, because
            // the copy does not carry it over.
            InputsOutputsViewModels = new ObservableCollection<BaseViewModel>(_inputsOutputsViewModels);
            _inputsOutputsViewModels.CollectionChanged += OnInputsOutputsChanged;
        }

        #endregion

        #region Update/Init

        private BaseViewModel AddInitializableElement<TViewModel, TObservable>(TObservable element, bool updateContext = false)
            where TViewModel : class, IInitializableViewModel<TObservable>, IOrderedViewModel<uint>
            where TObservable : class
        {
            // With updateContext the element is being added as new, so an id already present in
            // the device is rejected and the caller gets null instead of a view model.
            if (updateContext && CheckIfIdUsed(element))
            {
                return null;
            }

            // Built through the IoC container so the child receives its own injected dependencies
            // before Initialize hands it the observable.
            var viewModel = Mvx.IoCProvider.IoCConstruct<TViewModel>();
            viewModel.Initialize(element);

            if (updateContext)
            {
                var inputObservable = element as WiredInputTransmitterObservable;
                if (inputObservable != null)
                {
                    _context.ObservableDevice.WiredInputs.Add(inputObservable);
                }
                else
                {
                    var outputObservable = element as WiredOutputTransmitterObservable;
                    if (outputObservable != null)
                    {
                        _context.ObservableDevice.WiredOutputs.Add(outputObservable);
                    }
                }
            }

            // Lets a child ask for a re-sort, for example after its order key changes; the Add
            // below also fires CollectionChanged, which sorts unless _suppressSorting is set.
            viewModel.Reorder += OnReorder;
            _inputsOutputsViewModels.Add(viewModel as BaseViewModel);

            return viewModel as BaseViewModel;
        }

        private bool CheckIfIdUsed(object element)
        {
            var inputObservable = element as WiredInputTransmitterObservable;
            if (inputObservable != null)
            {
                return _context.ObservableDevice.WiredInputs.Any(e => e.Id == inputObservable.Id);
            }

            var outputObservable = element as WiredOutputTransmitterObservable;
            // Elements that are neither a wired input nor a wired output are never reported as
            // duplicates.
            return outputObservable != null && _context.ObservableDevice.WiredOutputs.Any(e => e.Id == outputObservable.Id);
        }

        private void OnReorder()
        {
            if (_suppressSorting)
                return;

            // CreateSortedCollection swaps in a new collection without a handler;
            // UpdateFilteredCollection then copies it, publishes the copy and subscribes to it.
            CreateSortedCollection();

            UpdateFilteredCollection();
        }

        private void CreateSortedCollection()
        {
            // Example: inputs with keys 3 and 1 and an output with key 2 give [input 1, input 3,
            // output 2]; elements of any other type are dropped from the list.
            var inputs = _inputsOutputsViewModels.Where(e => e is WiredInputTransmitterViewModel)
                .OfType<IOrderedViewModel<uint>>()
                .OrderBy(k => k.OrderKey)
                .Cast<BaseViewModel>();

            var outputs = _inputsOutputsViewModels.Where(e => e is WiredOutputTransmitterViewModel)
                .OfType<IOrderedViewModel<uint>>()
                .OrderBy(k => k.OrderKey)
                .Cast<BaseViewModel>();

            var employees = inputs.Concat(outputs);
            _inputsOutputsViewModels = new ObservableCollection<BaseViewModel>(employees);
        }

        private void Initialize(NewConfigurationMessage message)
        {
            _suppressSorting = true;

            // Disposes the previous children and starts a fresh collection before the new
            // configuration's elements are added.
            Clear();
            var device = _context.ObservableDevice;
            Support = _context.CurrentContext.Properties.Support;

            foreach (var wiredInput in device.WiredInputs.Cast<WiredInputTransmitterObservable>())
            {
                AddInitializableElement<WiredInputTransmitterViewModel, WiredInputTransmitterObservable>(wiredInput);
            }

            foreach (var wiredOutput in device.WiredOutputs.Cast<WiredOutputTransmitterObservable>())
            {
                AddInitializableElement<WiredOutputTransmitterViewModel, WiredOutputTransmitterObservable>(wiredOutput);
            }

            // Sorting is re-enabled and a Reset is sent through the handler, so the list is sorted
            // and grouped once after all the adds.
            _suppressSorting = false;

            OnInputsOutputsChanged(this, new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));

            SelectedIndex = -1;
            SelectedItem = null;

            ViewAppearing();
        }

        private void Clear()
        {
            foreach (var element in _inputsOutputsViewModels)
            {
                element.Dispose();
            }

            CreateObservableCollections();

            SelectedItem = null;
        }

        private void Search(SearchMessage message)
        {
            // Every child that implements ISearchViewModel adds its matches to this group, which
            // carries this list's title as its header; the group is added to the message even when
            // no child matched.
            var elementGroup = new SearchedElementsGroup
            {
                Header = Title,
            };

            foreach (var element in _inputsOutputsViewModels)
            {
                var e = element as ISearchViewModel;
                e?.Search(this, message, elementGroup);
            }

            message.SearchElementsGroups.Add(elementGroup);
        }

        #endregion

        #region IContextUpdater

        public void UpdateContext(IDevice device, bool validates = true)
        {
            var config = device.Config;

            // The device lists are emptied and rebuilt from the children, so their order follows
            // the sorted display list rather than the device's earlier order.
            device?.WiredInputs.Clear();
            device?.WiredOutputs.Clear();

            foreach (var element in _inputsOutputsViewModels.OfType<IContextUpdater>())
            {
                // Each child first writes its own settings; its Input or Output is then converted
                // by the factory into the device model.
                element.UpdateContext(device, true);

                var wiredInput = element as WiredInputTransmitterViewModel;
                if (wiredInput != null)
                {
                    device?.WiredInputs.Add(InputFactory.GetTransmitterWiredInput(wiredInput.Input));
                }

                var wiredOutput = element as WiredOutputTransmitterViewModel;
                if (wiredOutput != null)
                {
                    device?.WiredOutputs.Add(OutputFactory.GetTransmitterWiredOutput(wiredOutput.Output));
                }
            }

            var outputs = _memoryMapService.GetDtaParam<TransmitterWiredOutputActivePhoneNumbers>(config, false);
            var messages = _memoryMapService.GetDtaParam<TransmitterWiredOutputActivationPhoneNumbers>(config, false);

            // Both parameters are rebuilt from scratch, so an output that is no longer active
            // loses all its entries.
            outputs.PhoneNumbers.Clear();
            messages.Messages.Clear();
            foreach (var element in InputsOutputsViewModels)
            {
                var outputViewModel = element as WiredOutputTransmitterViewModel;

                if (outputViewModel?.Output != null && outputViewModel.Output.IsActivePhoneNumber)
                {
                    // For each active output, one message and one options entry are added per
                    // phone-number slot; for example, two active outputs with three slots give six
                    // of each. With more than one slot, each number is formatted with the output
                    // id and slot index; with one slot it is stored as it is.
                    for (int i = 0; i < device.Counts.WiredOutputPhoneNumbers; i++)
                    {
                        messages.Messages.Add(device.Counts.WiredOutputPhoneNumbers > 1 ?
                                        Functions.PhoneNumberToEC1Format(outputViewModel.Output.ActivatePhoneNumbers[i], outputViewModel.Output.Id, i) : 
                                        outputViewModel.Output.ActivatePhoneNumbers[i]);

                        outputs.PhoneNumbers.Add(new TransmitterWiredOutputActivePhoneNumbers.PhoneNumberOptions
                        {
                            Something1 = 0x00,
                            Count = 0x01,
                            Something3 = 0x00,
                            Something4 = 0x01,
                            OutputIds = new List<byte> { (byte)outputViewModel.Output.Id }
                        });
                    }
                }
            }

            // The rebuilt parameters are written back into the same config they were read from.
            _memoryMapService.SetDtaParam(config, outputs, true);
            _memoryMapService.SetDtaParam(config, messages, true);

            _logger.Info($"{this} updated context");
        }

        #endregion

        #region IListItemSelector

        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            // SetContentCommand is async void and is not awaited, so navigation may still be
            // running when the index below is set; IndexOf gives -1 for a view model not in the
            // list.
            SetContentCommand(viewModel);

            var index = _inputsOutputsViewModels.IndexOf(viewModel);
            SelectedIndex = index;
        }

        #endregion

        #region IListSelectedItemViewDisplayer

        public void SelectListItem(object item)
        {
            BaseViewModel viewmodel = null;

            var wiredInput = item as WiredInputTransmitterObservable;
            if (wiredInput != null)
            {
                // The observable model is matched with == to the Input or Output of the child that
                // wraps it; an item with no matching child leaves the selection unchanged.
                viewmodel = _inputsOutputsViewModels.OfType<WiredInputTransmitterViewModel>().FirstOrDefault(wi => wi.Input == wiredInput);
            }
            else
            {
                var wiredOutput = item as WiredOutputTransmitterObservable;
                if (wiredOutput != null)
                {
                    viewmodel = _inputsOutputsViewModels.OfType<WiredOutputTransmitterViewModel>().FirstOrDefault(wi => wi.Output == wiredOutput);
                }
            }

            if (viewmodel != null)
            {
                ChangeSelectedItem(viewmodel);
            }
        }

        #endregion
    }
}
