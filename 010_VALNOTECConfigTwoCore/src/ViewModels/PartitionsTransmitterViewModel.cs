/*
 * Keeps the partition list of a transmitter device in step with the loaded configuration, one
 * child view model per partition. A NewConfigurationMessage rebuilds the children from the data
 * context, sorts them by partition Id and selects the first one. Selection can come from the view,
 * from search results or from a plain partition model. UpdateContext writes the children back into
 * a device. The unsorted base collection is filled first and feeds the sorted list shown in the
 * view and the count in the header.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Partitions;
using GaltaLio.Resources;
using GaltaLio.Services;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class PartitionsTransmitterViewModel : BaseViewModel, IAddRemoveModel, IListItemSelector, IContextUpdater
    {
        /// <summary>
        /// Current child view model; set to null when the view passes several items or none.
        /// </summary>
        private PartitionTransmitterViewModel _selectedPartition;
        /// <summary>
        /// Starts at -1 so that ViewAppearing picks the first partition; every set also copies the
        /// value into SavedIndex.
        /// </summary>
        private int _selectedIndexPartition;
        /// <summary>
        /// Unsorted list filled from the device; its CollectionChanged handler refreshes the bound
        /// properties, and its Count gives the header's first number.
        /// </summary>
        private ObservableCollection<PartitionTransmitterViewModel> _partitionViewModelsBase;
        /// <summary>
        /// Sorted copy built from the base list by UpdateSortedCollection; this is the list the
        /// view binds to and the list selection indexes refer to.
        /// </summary>
        private ObservableCollection<PartitionTransmitterViewModel> _partitionViewModels;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;

        public PartitionTransmitterViewModel SelectedPartition
        {
            get => _selectedPartition;
            set => SetProperty(ref _selectedPartition, value);
        }

        public int SelectedIndexPartition
        {
            get => _selectedIndexPartition;
            set
            {
                SavedIndex = value;
                SetProperty(ref _selectedIndexPartition, value);
            }
        }

        public ObservableCollection<PartitionTransmitterViewModel> PartitionViewModels
        {
            get => _partitionViewModels;
            set => SetProperty(ref _partitionViewModels, value);
        }

        public bool AddedItem { get; set; }

        public bool RemovedItem { get; set; }

        public int SavedIndex { get; set; }

        public bool IsMultiList { get; set; }

        public override string Title => Resource.Partitions;

        /// <summary>
        /// Shows loaded partitions against the device's partition count, for example 3 loaded of 8
        /// gives "Partitions  3/8".
        /// </summary>
        public string HeaderText => $"{Resource.Partitions}  {_partitionViewModelsBase.Count}/{_context.ObservableDevice.Counts.Partitions}";

        public PartitionsTransmitterViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _memoryMapService = memoryMapService;
            _context = context;
            _selectedIndexPartition = -1;


            CreateObservableCollections();
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
        }

        /// <summary>
        /// IndexOf gives -1 when the view model is not in the sorted list, which clears the index.
        /// </summary>
        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            if (viewModel is PartitionTransmitterViewModel partition)
            {
                var index = PartitionViewModels.IndexOf(partition);
                SelectedIndexPartition = index;
            }
        }

        /// <summary>
        /// Gathers each partition's matches into one group headed by the page title and adds that
        /// group to the shared search message.
        /// </summary>
        private void Search(SearchMessage message)
        {
            var group = new SearchedElementsGroup {Header = Title};

            foreach (var partition in _partitionViewModels)
            {
                partition.Search(this, message, group);
            }

            message.SearchElementsGroups.Add(group);
        }

        /// <summary>
        /// Builds new collections rather than clearing the old ones, and hooks the change handler
        /// to the new base list each time.
        /// </summary>
        private void CreateObservableCollections()
        {
            _partitionViewModelsBase = new ObservableCollection<PartitionTransmitterViewModel>();
            _partitionViewModelsBase.CollectionChanged += PartitionViewModels_CollectionChanged;
            PartitionViewModels = new ObservableCollection<PartitionTransmitterViewModel>();
        }

        private void PartitionViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            RaisePropertyChanged(() => PartitionViewModels);
            RaisePropertyChanged(() => HeaderText);
        }

        /// <summary>
        /// A single partition gets selected and opened; a list opens its item only when it holds
        /// exactly one, and otherwise clears the selection. Any other non-null input fails the
        /// IList cast.
        /// </summary>
        public async void SetContentCommand(object input)
        {
            if (input == null)
                return;
            if (input is PartitionTransmitterViewModel selected)
            {
                SelectedIndexPartition = PartitionViewModels.IndexOf(selected);
                SelectedPartition = selected;
                selected.ViewAppearing();
                await _navigationService.Navigate(selected);
            }
            else
            {
                var list = ((IList)input).Cast<BaseViewModel>();
                if (list.Any())
                {
                    if (list.Count() > 1)
                    {

                        SelectedPartition = null;
                    }
                    else
                    {
                        list.ElementAt(0).ViewAppearing();
                        await _navigationService.Navigate(list.ElementAt(0));
                    }
                }
                else
                {

                    SelectedPartition = null;
                }
            }

        }

        /// <summary>
        /// Selects the first partition only when nothing is selected yet, as after Clear, and then
        /// refreshes the info for every partition.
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
            foreach (var partition in PartitionViewModels)
            {
                partition.Dispose();
            }
        }

        /// <summary>
        /// Orders by Partition.Id, so the view's indexes follow Id order and not device order.
        /// </summary>
        private void UpdateSortedCollection()
        {
            var sortedPartitions = _partitionViewModelsBase.OrderBy(p => p.Partition.Id);

            var sorted = new ObservableCollection<PartitionTransmitterViewModel>();

            foreach (var partition in sortedPartitions)
            {
                sorted.Add(partition);
            }

            PartitionViewModels =  new ObservableCollection<PartitionTransmitterViewModel>(sorted);
        }

        /// <summary>
        /// Children are disposed before the collections are replaced. Resetting the index to -1
        /// lets the next ViewAppearing select the first partition again.
        /// </summary>
        public  void Clear()
        {
            foreach (var partition in PartitionViewModels)
            {
                partition.Dispose();
            }

            CreateObservableCollections();

            SelectedIndexPartition = -1;
            SelectedPartition = null;
            _messenger.Publish(new PartitionsChangedMessage(this));
        }

        /// <summary>
        /// Clear runs first so that the children of a previous configuration are disposed; each
        /// device partition must be a PartitionTransmitterObservable or the cast throws.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            Clear();

            foreach (var partition in _context.ObservableDevice.Partitions)
            {
                var partitionViewModel = Mvx.IoCProvider.IoCConstruct<PartitionTransmitterViewModel>();
                partitionViewModel.Initialize((PartitionTransmitterObservable)partition);
                _partitionViewModelsBase.Add(partitionViewModel);
            }

            UpdateSortedCollection();

            ViewAppearing();
        }

        /// <summary>
        /// Builds, for each partition, a flag list sized to the highest Id plus one and marks only
        /// that partition's own Id. Example: with a highest Id of 3, the partition with Id 2 gets
        /// [false, false, true, false] before CreatePartitionInfo runs.
        /// </summary>
        private void UpdatePartitionInfo()
        {
            if (!PartitionViewModels.Any())
                return;

            var max = PartitionViewModels.Max(p => p.Partition.Id);

            foreach (var partition in PartitionViewModels)
            {
                var partitions = Enumerable.Repeat(false, max + 1).ToList();

                if (partition.Partition.Id >= 0 && partition.Partition.Id < partitions.Count)
                    partitions[partition.Partition.Id] = true;

                partition.Partition.PartitionInfo = PartitionHelper.CreatePartitionInfo(partitions);

                partition.ViewAppearing();
            }
        }

        /// <summary>
        /// Maps a partition model back to its view model by reference; items that are not found or
        /// are of another type are ignored.
        /// </summary>
        public void SelectListItem(object item)
        {
            BaseViewModel viewModelSelected = null;
            if (item is PartitionTransmitterObservable transmitter)
                viewModelSelected = PartitionViewModels.FirstOrDefault(p => p.Partition == transmitter);

            if (viewModelSelected != null)
                ChangeSelectedItem(viewModelSelected);
        }

        /// <summary>
        /// Does nothing for devices that are not transmitters. The device's partition list is
        /// emptied before each child writes its own partition into the device.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!(device is ITransmitterDevice transmitterDevice))
                return;

            if (transmitterDevice != null)
                transmitterDevice.Partitions.Clear();

            foreach (var partition in _partitionViewModels)
            {
                partition.UpdateContext(device);
            }

            _logger.Info($"{this} updated context");
        }
    }
}
