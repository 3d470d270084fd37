/*
 * Keeps a list of partition view models in step with the device's partition collection, and
 * handles selection, navigation, adding, removing and search for them. Adds and removes go into an
 * unsorted base collection whose change events refresh the list and header bindings, and a
 * displayed copy sorted by partition id is rebuilt after each change. Messenger subscriptions
 * rebuild the list on a new configuration, add search results, and remove a partition on request.
 * UpdateContext writes default, disabled parameters into the device config for every partition id
 * no view model uses, then lets each view model write its own state.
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
using GaltaLio.Factories;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using GaltaLio.Resources;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class PartitionsViewModel : BaseViewModel, IAddRemoveModel, IListItemSelector, IContextUpdater
    {
        private PartitionViewModel _selectedPartition;
        private int _selectedIndexPartition;
        /// <summary>
        /// Unsorted source collection; it is the only one wired to
        /// PartitionViewModels_CollectionChanged, so header counts follow it.
        /// </summary>
        private ObservableCollection<PartitionViewModel> _partitionViewModelsBase;
        /// <summary>
        /// Sorted copy, replaced as a whole instance by UpdateSortedCollection rather than edited
        /// in place.
        /// </summary>
        private ObservableCollection<PartitionViewModel> _partitionViewModels;
        
        private readonly IMemoryMapService _memoryMapService;
        private readonly IPartitionService _partitionService;
        private readonly IDataContext _context;

        #region Public properties

        public PartitionViewModel SelectedPartition
        {
            get => _selectedPartition;
            set => SetProperty(ref _selectedPartition, value);
        }

        public int SelectedIndexPartition
        {
            get => _selectedIndexPartition;
            set
            {
                // SavedIndex is written on every assignment, even when SetProperty finds the value
                // unchanged and raises nothing.
                SavedIndex = value;
                SetProperty(ref _selectedIndexPartition, value);
            }
        }

        public ObservableCollection<PartitionViewModel> PartitionViewModels
        {
            get => _partitionViewModels;
            set => SetProperty(ref _partitionViewModels, value);
        }
        
        public bool AddedItem { get; set; }
        
        public bool RemovedItem { get; set; }
        
        public int SavedIndex { get; set; }

        public bool IsMultiList { get; set; }

        #endregion Public properties

        #region IMvxViewModel implementation

        public override string Title => GaltaLio.Resources.Resource.Partitions;

        /// <summary>
        /// Counts the base collection against the device limit, e.g. three partitions on a device
        /// allowing eight shows the resource text followed by "3/8".
        /// </summary>
        public string HeaderText =>
            $"{GaltaLio.Resources.Resource.Partitions}  {_partitionViewModelsBase.Count}/{_context.ObservableDevice.Counts.Partitions}";

        #endregion IMvxViewModel implementation

        #region Constructor

        public PartitionsViewModel(IMemoryMapService memoryMapService, IPartitionService partitionService, IDataContext context)
        {
            _memoryMapService = memoryMapService;
            _partitionService = partitionService;
            _context = context;
            // -1 means nothing selected; ViewAppearing relies on it to select the first partition.
            _selectedIndexPartition = -1;

            #region Observable collections

            CreateObservableCollections();

            #endregion Observable collections

            #region Messaging

            // Tokens are kept in the inherited list because the MvvmCross messenger holds
            // subscriptions weakly by default and drops them once the token is collected.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<Messages.RemoveMessages.RemovePartitionMessage>(RemovePartition));

            #endregion Messaging
        }

        /// <summary>
        /// SingleOrDefault throws if more than one view model matches the message's partition; the
        /// sender's callback runs only when the user confirms and the removal completes.
        /// </summary>
        private async void RemovePartition(Messages.RemoveMessages.RemovePartitionMessage message)
        {
            var partition = PartitionViewModels.SingleOrDefault(e => e.Partition.Equals(message.Partition));

            if (await RemoveCommand(partition))
            {
                message.RemovedAction();
            }
        }

        #endregion Constructor
        
        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            if (viewModel is PartitionViewModel partitionViewModel)
            {
                // IndexOf returns -1 if the view model is not in the displayed list, which clears
                // the index.
                var index = PartitionViewModels.IndexOf(partitionViewModel);
                SelectedIndexPartition = index;
                SetContentCommand(viewModel);
            }
        }

        #region Search

        private void Search(SearchMessage message)
        {
            // One group headed by Title collects the matches that each partition view model adds
            // for itself.
            var group = new SearchedElementsGroup() {Header = Title};
            foreach (var partition in _partitionViewModels)
            {
                partition.Search(this, message, group);
            }

            message.SearchElementsGroups.Add(group);
        }

        #endregion Search

        #region Observable collections

        /// <summary>
        /// Called again by Clear; the old base collection is dropped, and the handler is attached
        /// only to the new one.
        /// </summary>
        private void CreateObservableCollections()
        {
            _partitionViewModelsBase = new ObservableCollection<PartitionViewModel>();
            _partitionViewModelsBase.CollectionChanged += PartitionViewModels_CollectionChanged;
            PartitionViewModels = new ObservableCollection<PartitionViewModel>();
        }

        private void PartitionViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Both are raised because HeaderText is computed and has no backing field to notify
            // through.
            RaisePropertyChanged(() => PartitionViewModels);
            RaisePropertyChanged(() => HeaderText);
        }

        #endregion Observable collections

        #region Commands

        /// <summary>
        /// Accepts either a single partition view model or a list of selected items; anything else
        /// that is not an IList makes the cast throw.
        /// </summary>
        public async void SetContentCommand(object items)
        {
            if (items == null)
                return;

            if (items is PartitionViewModel partitionViewModel)
            {
                SelectedIndexPartition = PartitionViewModels.IndexOf(partitionViewModel);
                SelectedPartition = partitionViewModel;
                partitionViewModel.ViewAppearing();
                await _navigationService.Navigate(partitionViewModel);
            }
            else
            {
                var collectionModelList = ((IList) items).Cast<BaseViewModel>();
                var baseViewModels = collectionModelList as BaseViewModel[] ?? collectionModelList.ToArray();

                if (baseViewModels.Any())
                {
                    // With more than one selected item the selection is cleared and no page is
                    // opened; exactly one item is opened.
                    if (baseViewModels.Count() > 1)
                    {
                        SelectedPartition = null;
                    }
                    else
                    {
                        baseViewModels.ElementAt(0).ViewAppearing();
                        await _navigationService.Navigate(baseViewModels.ElementAt(0));
                    }
                }
                else
                {
                    SelectedPartition = null;
                }
            }
        }

        /// <summary>
        /// Selects and shows the first partition only when the list is non-empty and no index is
        /// set, then refreshes every partition's info.
        /// </summary>
        public override void ViewAppearing()
        {
            RemovedItem = true;
            if (PartitionViewModels.Count > 0 && SelectedIndexPartition == -1)
            {
                SelectedIndexPartition = 0;
                SelectedPartition = PartitionViewModels[0];
                SelectedPartition?.ViewAppearing();
            }
            UpdatePartitionInfo();
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            // Disposes only the displayed collection's view models.
            foreach (var partition in PartitionViewModels)
            {
                partition.Dispose();
            }
        }

        /// <summary>
        /// Orders by Id, e.g. ids 3, 0, 1 become 0, 1, 3, and assigns a new instance so bound views
        /// get a property change rather than item events.
        /// </summary>
        private void UpdateSortedCollection()
        {
            var selectedPartitions =
                from partition in _partitionViewModelsBase orderby partition.Partition.Id ascending select partition;
            var collection = new ObservableCollection<PartitionViewModel>();
            foreach (var newPartition in selectedPartitions)
            {
                collection.Add(newPartition);
            }
            PartitionViewModels = new ObservableCollection<PartitionViewModel>(collection);
        }

        public void AddPartitionCommand()
        {
            try
            {
                // Takes the first free id from the partition service; a MissingFieldException from
                // this block is shown as an alert snack bar instead of propagating.
                var freePartitionId = _partitionService.GetFirstIndex();
                var cpxPartitionObservable =
                    new CpxPartitionObservable(GaltaLio.Factories.PartitionFactory.GetPartition(freePartitionId));
                var partitionViewModel = Mvx.IoCProvider.IoCConstruct<PartitionViewModel>();
                partitionViewModel.Initialize(cpxPartitionObservable);
                partitionViewModel.PartitionNumberUpdated += OnPartitionNumberUpdated;
                // The model goes into the device's partition list as well as the view model list,
                // so both describe the same partitions.
                _context.ObservableDevice.Partitions.Add(cpxPartitionObservable);
                _partitionViewModelsBase.Add(partitionViewModel);
                UpdateSortedCollection();
                _messenger.Publish(new PartitionsChangedMessage(this));
                AddedItem = true;
                SelectedIndexPartition = freePartitionId;
            }
            catch (MissingFieldException exception)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(exception.Message)));
            }
            // Runs on both success and failure, so existing partitions keep current info.
            UpdatePartitionInfo();
        }

        /// <summary>
        /// Leaves the selection at -1 and null so a later ViewAppearing selects the first partition
        /// again.
        /// </summary>
        public void Clear()
        {
            foreach (var partitionViewModel in PartitionViewModels)
            {
                partitionViewModel.Dispose();
            }
            CreateObservableCollections();
            SelectedIndexPartition = -1;
            SelectedPartition = null;
        }

        /// <summary>
        /// When showRemoveDialog is true, a confirmation for one item is shown and false is
        /// returned if the user declines, leaving everything unchanged.
        /// </summary>
        public async Task<bool> RemoveCommand(PartitionViewModel partitionViewModel, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var viewmodel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                if (await _navigationService.Navigate<int, bool>(viewmodel, 1) == false)
                    return false;
            }
            var index = PartitionViewModels.IndexOf(partitionViewModel);
            // Connected devices are detached through the view model before it is disposed and
            // removed from both collections and from the device.
            partitionViewModel.RemoveDevices(partitionViewModel.ConnectedDevicesViewModels.ToArray());
            partitionViewModel.Dispose();
            PartitionViewModels.Remove(partitionViewModel);
            _partitionViewModelsBase.Remove(partitionViewModel);
            _context.ObservableDevice.Partitions.Remove(partitionViewModel.Partition);
            if (PartitionViewModels.Count > 0)
            {
                // Keeps the same position after removal, stepping back when the last item was
                // removed: with three items, removing index 2 leaves a count of 2, so index 1 is
                // selected; removing index 0 selects the new index 0.
                if (PartitionViewModels.Count == index)
                {
                    index--;
                }
                SelectedIndexPartition = index;
            }
            else
            {
                SelectedIndexPartition = -1;
                SelectedPartition = null;
            }
            // Resolves the selected view model from the adjusted index; this is skipped when the
            // list became empty.
            if (SelectedIndexPartition >= 0)
            {
                SelectedPartition = PartitionViewModels.ElementAt(SelectedIndexPartition);
            }
            return true;
        }

        /// <summary>
        /// A single confirmation covers all selected partitions; each removal is then awaited in
        /// turn with its own dialog suppressed, so index bookkeeping runs once per item.
        /// </summary>
        public async void RemovePartitionsCommand(object elements)
        {
            var modelsCollection = ((IEnumerable) elements).Cast<PartitionViewModel>().ToArray();
            if (modelsCollection.Any())
            {
                var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                if (await _navigationService.Navigate<int, bool>(removeItemsDialogViewModel,
                    modelsCollection.Length) == false)
                    return;

                foreach (var partition in modelsCollection)
                {
                    await RemoveCommand(partition, false);
                }

                // Built from the removed view models and the context; its ZonesWithRules decides
                // whether the smart-rules dialog is shown.
                var smartRulesMessage = new Messages.SmartHome.SmartRulesRemoveConnectedDevicesMessage(this, modelsCollection, _context);
                if (smartRulesMessage.ZonesWithRules.Any())
                {
                    var confirmationDialog = DialogAssistant.AskUser(DialogType.RemoveConnectedSmartRules, this);
                    var confirmationDialogResult = await _navigationService.Navigate<DialogResult>(confirmationDialog);
                    if (confirmationDialogResult != DialogResult.Yes)
                    {
                        // Publishes the smart-rules message whenever the dialog result is anything
                        // other than Yes.
                        _messenger.Publish(smartRulesMessage);
                    }
                }

                // RemovedItem and the changed message are set only when something was selected for
                // removal.
                RemovedItem = true;
                _messenger.Publish(new PartitionsChangedMessage(this));
            }
            UpdatePartitionInfo();
        }

        #endregion Commands

        #region Private members

        /// <summary>
        /// Clear resets the selection to -1, so the ViewAppearing call below selects the first
        /// partition of the new configuration.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            Clear();
            foreach (var partition in _context.ObservableDevice.Partitions)
            {
                var partitionViewModel = Mvx.IoCProvider.IoCConstruct<PartitionViewModel>();
                // The cast throws if the device holds a partition that is not a
                // CpxPartitionObservable.
                partitionViewModel.Initialize((CpxPartitionObservable) partition);
                partitionViewModel.PartitionNumberUpdated += OnPartitionNumberUpdated;
                _partitionViewModelsBase.Add(partitionViewModel);
            }
            UpdateSortedCollection();
            ViewAppearing();
            _messenger.Publish(new PartitionsChangedMessage(this));
        }

        /// <summary>
        /// A changed partition number can move it in the id order, so the current selection is
        /// saved, reset, the list re-sorted, and the same view model reselected at its new position
        /// via IndexOf.
        /// </summary>
        private void OnPartitionNumberUpdated()
        {
            var selectedPartition = SelectedPartition;
            if (selectedPartition != null)
            {
                SelectedIndexPartition = 0;
                SelectedPartition = null;
            }
            // With no selection, SetContentCommand returns at once and ChangeSelectedItem does
            // nothing, so only the sort and the info refresh take effect.
            SetContentCommand(selectedPartition);
            UpdateSortedCollection();
            ChangeSelectedItem(selectedPartition);
            UpdatePartitionInfo();
        }

        private void UpdatePartitionInfo()
        {
            if (!PartitionViewModels.Any())
                return;

            // Returns early on an empty list because Max throws on an empty sequence.
            var maxCounter = PartitionViewModels.Max(p => p.Partition.Id);
            foreach (var partition in PartitionViewModels)
            {
                // Each partition gets a fresh list of length max id plus one with only its own id
                // set; for ids 0, 2 and 5, partition 2 receives six flags with only index 2 true.
                var availables = Enumerable.Repeat(false, maxCounter + 1).ToList();
                if (partition.Partition.Id >= 0 && partition.Partition.Id < availables.Count)
                {
                    availables[partition.Partition.Id] = true;
                }
                partition.Partition.PartitionInfo = PartitionHelper.CreatePartitionInfo(availables);
                // ViewAppearing is called on every partition so each picks up its new info.
                partition.ViewAppearing();
            }
        }

        #endregion Private members

        #region IListItemSelector implementation

        public void SelectListItem(object item)
        {
            BaseViewModel viewModelToSelect = null;
            if (item is CpxPartitionObservable partition)
            {
                // Matches by reference, so only the same observable instance held by a view model
                // is found.
                viewModelToSelect = PartitionViewModels.FirstOrDefault(p => p.Partition == partition);
            }
            if (viewModelToSelect != null)
            {
                ChangeSelectedItem(viewModelToSelect);
            }
        }

        #endregion IListItemSelector implementation

        #region IContextUpdater implementation

        public void UpdateContext(GaltaLio.Domain.Device.IDevice device, bool validates = true)
        {
            // Devices that are not CPX devices are left untouched.
            if (!(device is GaltaLio.Domain.Device.CpxDevice.ICpxDevice cpxDevice))
                return;
            
            // The device's partition list is emptied; only the loops below write partition data
            // back to the device.
            cpxDevice?.Partitions.Clear();
        
            // Ids run from 0 to the device's partition count minus one; for example, with a count
            // of 4 and view models for ids 0 and 2, ids 1 and 3 are reset and disabled.
            for (short i = 0; i < device.Counts.Partitions; i++)
            {
                if (PartitionViewModels.Count(e => e.Partition.Id == i) > 0)
                    continue;
                
                // Options, exit time and alarm time are set to 0 and the name to an empty string
                // for each unused id.
                _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.Parameters.CPX.CpxPartitionOptions>(device.Config, 0, i);
                _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.Parameters.CPX.CpxPartitionTimeForExit>(device.Config, 0, i);
                _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.Parameters.CPX.CpxPartitionAlarmTime>(device.Config, 0, i);
                _memoryMapService.SetParam<GaltaLio.Domain.MemoryMap.Parameters.CPX.CpxPartitionName>(device.Config, "", i);
                
                // The options are read back after the reset so that only IsDisable changes before
                // they are written again.
                var options = _memoryMapService.GetParam<GaltaLio.Domain.MemoryMap.Parameters.CPX.CpxPartitionOptions>(device.Config, i);
                options.IsDisable = true;
                _memoryMapService.SetParam(device.Config, options);
            }
        
            // Every remaining view model then writes its own partition into the device.
            foreach (var partitionViewModel in _partitionViewModels)
            {
                partitionViewModel.UpdateContext(device);
            }
        
            _logger.Info($"{this} updated context");
        }

        #endregion IContextUpdater implementation
    }
}
