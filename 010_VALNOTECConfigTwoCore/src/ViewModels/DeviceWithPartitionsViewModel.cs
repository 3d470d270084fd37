/*
 * Base for view models that show a device's partitions as a checkable group list and keep a
 * per-partition on/off map in step with it. Subclasses supply the map (Partitions) and the summary
 * list (PartitionsInfo). RefreshPartitions matches the group's items to the partitions of the
 * context's observable device, inserts new ones in Id order, and wires each item's state change to
 * SetPartition. It then rebuilds PartitionsInfo from the items. The constructor leaves the group
 * empty, so items appear only after a refresh.
 */
namespace VALNOTEC.Config.Two.Core.ViewModels
{
    using System.Collections.Generic;
    using System.Linq;
    using BrabeTia.MvvmApp.Models.ListModels;
    using BrabeTia.MvvmApp.ViewModels;
    using GaltaLio.DataContext;
    using GaltaLio.Resources;
    using Messages;
    using Models.ListModels;
    using Utils;

    public abstract class DeviceWithPartitionsViewModel : BaseViewModel, IPartitionHolderViewModel
    {
        protected readonly IDataContext _context;
        protected GroupListItemModel _partitionsGroup;
        protected bool _partitionGroupIsVisible;

        /// <summary>
        /// The parameterless form resolves the data context from the MvvmCross IoC container.
        /// </summary>
        protected DeviceWithPartitionsViewModel() : this(MvvmCross.Mvx.IoCProvider.Resolve<IDataContext>())
        {
        }

        public DeviceWithPartitionsViewModel(IDataContext context)
        {
            _partitionsGroup = new GroupListItemModel { Text = Resource.Partitions };
            _context = context;

            _partitionGroupIsVisible = true;

            InitializePartitions();
        }

        public GroupListItemModel PartitionsGroup
        {
            get => _partitionsGroup;
            set => SetProperty(ref _partitionsGroup, value);
        }

        public bool PartitionGroupIsVisible
        {
            get => _partitionGroupIsVisible;
            set => SetProperty(ref _partitionGroupIsVisible, value);
        }

        public abstract IDictionary<short, bool> Partitions { get; }

        public abstract IList<ListItemPartitionModel> PartitionsInfo { get; set; }

        protected void InitializePartitions()
        {
            PartitionsGroup.Items = new List<ListItemModel>();
        }

        protected virtual void PartitionsChanged(PartitionsChangedMessage obj)
        {
            RefreshPartitions();
        }

        protected void RefreshPartitions()
        {
            // Keeps only the items whose Id still matches a device partition and rebuilds each one
            // with the partition's current display name and object. Checked comes from the map and
            // is false when the key is absent. Single throws if two device partitions share an Id.
            PartitionsGroup.Items = PartitionsGroup.Items.Where(e => _context.ObservableDevice.Partitions.Count(x => x.Id == e.Id) > 0).Select(e => new MovableCheckableListItemModel { Id = e.Id, IsVisible = e.IsVisible, Text = _context.ObservableDevice.Partitions.Single(x => x.Id == e.Id).DisplayNameFull, ExtraData = _context.ObservableDevice.Partitions.Single(x => x.Id == e.Id), Checked = Partitions.ContainsKey((short)e.Id) ? Partitions[(short)e.Id] : false }).Cast<ListItemModel>().ToList();

            foreach (var partition in _context.ObservableDevice.Partitions)
            {
                if (_partitionsGroup.Items.Count(x => x.Id == partition.Id) <= 0)
                {
                    // A linear scan for the first item with a larger Id keeps the list in
                    // ascending Id order. With Ids [1,3], a new partition 2 stops at index 1 and
                    // lands between them. If no item has a larger Id, the new one is appended.
                    var index = 0;
                    var found = false;
                    while (!found && index < _partitionsGroup.Items.Count)
                    {
                        if (PartitionsGroup.Items[index].Id > partition.Id)
                        {
                            found = true;
                        }
                        else
                        {
                            index++;
                        }
                    }
                    // A newly added partition takes its checked state from the map if it has an
                    // entry, otherwise from IsDefault.
                    _partitionsGroup.Items.Insert(index, new MovableCheckableListItemModel()
                    {
                        IsVisible = true,
                        Text = partition.DisplayNameFull,
                        Id = partition.Id,
                        Checked = Partitions.ContainsKey(partition.Id) ? Partitions[partition.Id] : partition.IsDefault,
                        ExtraData = partition
                    });
                }
            }
            // Every checkable item has its handler rewired on each refresh, and any missing map
            // key is seeded with the item's state. This way SetPartition finds a key for each item
            // from this list.
            foreach (var partitionListItem in _partitionsGroup.Items)
            {
                if (partitionListItem is CheckableListItemModel checkableListItem)
                {
                    partitionListItem.ChangeStateAction = () => SetPartition(checkableListItem);
                    if (!Partitions.ContainsKey((short)checkableListItem.Id))
                    {
                        Partitions.Add((short)checkableListItem.Id, checkableListItem.Checked);
                    }
                }
            }

            UpdatePartitionDisplay();
        }

        void UpdatePartitionDisplay()
        {
            PartitionsInfo = PartitionHelper.CreatePartitionInfo(_partitionsGroup.Items.Cast<CheckableListItemModel>().ToList());
        }

        /// <summary>
        /// Copies the item's Checked value into the map only when the key already exists, then
        /// rebuilds the summary.
        /// </summary>
        private void SetPartition(CheckableListItemModel partitionItem)
        {
            if (Partitions.ContainsKey((short)partitionItem.Id))
            {
                Partitions[(short)partitionItem.Id] = partitionItem.Checked;
            }

            UpdatePartitionDisplay();
        }

        public void NavigateConnectedPartitionCommand(object element)
        {
            // A null element is ignored and no message is published.
            if (element == null)
                return;

            _messenger.Publish(new LeftMenuSelectMessage(this, BrabeTia.MvvmApp.Models.MenuModels.MenuItemType.Partitions, element));
        }

    }
}
