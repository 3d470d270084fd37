/*
 * Keeps an editable list of connections for a settings dialog. Entries are added, edited and
 * removed through navigation to dialog view models, kept sorted by type, and one entry at a time
 * is marked selected. Initialize stores clones of the list, and CloseCommand puts those clones
 * back unless SaveConfigurationCommand has cleared the reset flag, which happens only after it
 * writes the OSM connections to the app configuration. All selection changes go through
 * SetSelectedIndex, which marks a single item and publishes DoEventsMessage. Cancelled dialogs
 * raise OnCollectionChangeCancelled, and incoming SearchMessages get one search entry per
 * connection.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.AddConnectionViewModels;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Domain.Connection;
using GaltaLio.Interfaces;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;


namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public abstract class ConnectionSettingsBaseViewModel : BaseDialogViewModel, IAddRemoveModel, IConnectionSettingsViewModel
    {
        /// <summary>
        /// ValidateGroup replaces this field directly with a sorted copy and so raises no change
        /// notification, which is why its callers raise ConnectionsGroup afterwards.
        /// </summary>
        private ObservableCollection<ConnectionBase> _connectionsGroup;
        private int _selectedIndex;
        /// <summary>
        /// Starting type for the add dialog: F4 at first, then the type of the last connection
        /// added or edited.
        /// </summary>
        private ConnectionType _lastConnectionType;
        /// <summary>
        /// True from Initialize until a successful save; while it is true, closing discards edits
        /// and restores _startingConnections.
        /// </summary>
        private bool _resetConnections;
        private ICollection<ConnectionBase> _startingConnections;
        private readonly IAppConfigurationService _appConfigurationService;

        public override string Title
        {
            get { return Resource.ConnectionSettings; }
        }

        public event Action OnCollectionChangeCancelled;

        #region Properties

        public ObservableCollection<ConnectionBase> ConnectionsGroup
        {
            get { return _connectionsGroup; }
            set { SetProperty(ref _connectionsGroup, value); }
        }

        public int SelectedIndex
        {
            get { return _selectedIndex; }
            // SavedIndex is recorded even when the value is unchanged. SetSelectedIndex is called
            // with false so it does not set SelectedIndex again and loop back here.
            set
            {
                var oldInd = _selectedIndex;
                SetProperty(ref _selectedIndex, value);
                SavedIndex = value;
                if (oldInd != value)
                    SetSelectedIndex(value, false);
            }
        }

        public bool AddedItem { get; set; }
        public bool RemovedItem { get; set; }
        public int SavedIndex { get; set; }
        public bool IsMultiList { get; set; }

        protected virtual AddConnectionBaseViewModel AddConnectionViewModel { get; }

        #endregion

        protected ConnectionSettingsBaseViewModel(IAppConfigurationService appConfigurationService)
        {
            _appConfigurationService = appConfigurationService;
            // The token goes into _subscriptionTokens, and the strong reference keeps the handler
            // alive while subscribed.
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
            _lastConnectionType = ConnectionType.F4;
            ConnectionsGroup = new ObservableCollection<ConnectionBase>();
        }

        #region Search

        /// <summary>
        /// Adds one group, headed with the dialog title, to the message on every search. Each
        /// connection is offered as "type description: name".
        /// </summary>
        private void Search(SearchMessage message)
        {
            var searchedViewModelElementsGroup = new SearchedElementsGroup
            {
                Header = Title
            };

            foreach (var connection in ConnectionsGroup)
            {
                SearchAssistant.AddSearchElement(this, Resource.Connections,
                    $"{Functions.EnumDescriptionToString(connection.Type)}: {connection.Name}", searchedViewModelElementsGroup,
                    message.SearchText);
            }

            message.SearchElementsGroups.Add(searchedViewModelElementsGroup);
        }

        #endregion

        /// <summary>
        /// Asks for one confirmation covering all selected elements, then removes each without a
        /// further dialog. An empty selection returns before any dialog, and an element that is not
        /// a ConnectionBase makes Cast throw.
        /// </summary>
        public async void RemoveConnectionsCommand(object elements)
        {
            var modelsCollection = ((IEnumerable)elements).Cast<ConnectionBase>().ToArray();
            if (modelsCollection.Length == 0)
                return;

            var dialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
            var confirmed = await _navigationService.Navigate(dialog, modelsCollection.Length);
            RemovedItem = true;
            if (!confirmed)
            {
                OnCollectionChangeCancelled?.Invoke();
                return;
            }

            foreach (var item in modelsCollection)
            {
                await RemoveConnectionCommand(item, false);
            }

            RemovedItem = true;
        }

        /// <summary>
        /// Returns false only when the user declines the dialog. A connection not in the list is
        /// left alone and still returns true.
        /// </summary>
        public async Task<bool> RemoveConnectionCommand(ConnectionBase connection, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var dialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var confirmed = await _navigationService.Navigate(dialog, 1);
                RemovedItem = true;
                if (!confirmed)
                {
                    OnCollectionChangeCancelled?.Invoke();
                    return false;
                }
            }

            RemovedItem = true;

            var removeInd = ConnectionsGroup.IndexOf(connection);

            if (removeInd >= 0)
            {
                var indexToSelect = removeInd;
                // When index 0 is removed, the next item slides into slot 0 and stays the target.
                // When a later index is removed, the previous item is chosen, so removing index 3
                // of 5 selects index 2.
                if (removeInd == 0)
                {
                    indexToSelect = 0;
                }
                else if (removeInd > 0 && ConnectionsGroup.Count > 1)
                {
                    indexToSelect--;
                }
                else
                {
                    indexToSelect = -1;
                }

                ConnectionsGroup.RemoveAt(removeInd);
                await RaisePropertyChanged(() => ConnectionsGroup);
                // Selection moves only if the removed item was the selected one. If the list is
                // now empty, SetSelectedIndex ignores index 0 as out of range.
                if (connection.IsSelected)
                {
                    SetSelectedIndex(indexToSelect, true);
                }
            }

            return true;
        }

        public void SelectConnectionCommand(ConnectionBase connectionBase)
        {
            SetSelectedIndex(ConnectionsGroup.IndexOf(connectionBase));
        }

        /// <summary>
        /// The dialog gets the existing connection and returns a replacement, or null on cancel.
        /// The replacement takes the old slot and selection flag, then the list is re-sorted, so
        /// its new index is looked up by reference afterwards.
        /// </summary>
        public async void EditConnectionCommand(ConnectionBase connection)
        {
            var newConnection = await _navigationService.Navigate<object, ConnectionBase>(AddConnectionViewModel,
                connection);
            RemovedItem = true;
            if (newConnection == null)
            {
                OnCollectionChangeCancelled?.Invoke();
                return;
            }

            _lastConnectionType = newConnection.Type;
            newConnection.IsSelected = connection.IsSelected;
            var connIndex = ConnectionsGroup.IndexOf(connection);

            ConnectionsGroup[connIndex] = newConnection;
            ValidateGroup();
            await RaisePropertyChanged(() => ConnectionsGroup);
            SetSelectedIndex(ConnectionsGroup.IndexOf(newConnection));
        }

        /// <summary>
        /// The dialog opens with the last used type. The new connection is appended, sorted into
        /// place by type, and selected.
        /// </summary>
        public async void AddConnectionCommand()
        {
            var newConnection = await _navigationService.Navigate<object, ConnectionBase>(AddConnectionViewModel,
                _lastConnectionType);

            if (newConnection == null)
            {
                RemovedItem = true;
                OnCollectionChangeCancelled?.Invoke();
                return;
            }

            AddedItem = true;
            _lastConnectionType = newConnection.Type;
            ConnectionsGroup.Add(newConnection);

            ValidateGroup();
            await RaisePropertyChanged(() => ConnectionsGroup);
            SetSelectedIndex(ConnectionsGroup.IndexOf(newConnection));
        }

        /// <summary>
        /// Only OsmConnection entries are written back. If the configuration is not an
        /// AppConfigurationBase, nothing is saved and the reset flag stays set, so closing still
        /// restores the snapshot.
        /// </summary>
        public virtual void SaveConfigurationCommand()
        {
            if (!(_appConfigurationService.GetConfiguration() is AppConfigurationBase appConfiguration))
                return;

            appConfiguration.OsmConnections = _connectionsGroup.Where(e => e is OsmConnection).Cast<OsmConnection>()
                .ToList();
            _messenger.Publish(new ConnectionSettingsSavedMessage(this));
            _resetConnections = false;
        }

        public override Task CloseCommand()
        {
            if (_resetConnections)
            {
                // The restored list holds the same snapshot objects, so IndexOf finds the one
                // flagged selected. If none is flagged, IndexOf returns -1 and the selection is
                // left as it is.
                ConnectionsGroup = new ObservableCollection<ConnectionBase>(_startingConnections);
                var selected = _startingConnections.FirstOrDefault(c => c.IsSelected);
                SelectConnectionCommand(selected);
            }
            else
            {
                // Keeps only the last flagged item selected, so at most one connection leaves the
                // dialog marked.
                var selected = ConnectionsGroup.LastOrDefault(c => c.IsSelected);
                foreach (var connection in ConnectionsGroup)
                {
                    connection.IsSelected = false;
                }

                if (selected != null)
                {
                    selected.IsSelected = true;
                }
            }

            return base.CloseCommand();
        }

        /// <summary>
        /// Any out-of-range index, including -1, returns early and leaves every flag untouched.
        /// Otherwise all flags are cleared before exactly one is set.
        /// </summary>
        protected void SetSelectedIndex(int index, bool updateIndexProperty = true)
        {
            if (index < 0 || index >= ConnectionsGroup.Count)
                return;
            var connection = ConnectionsGroup[index];
            foreach (var item in ConnectionsGroup)
            {
                item.IsSelected = false;
            }

            connection.IsSelected = true;
            if (updateIndexProperty)
            {
                SelectedIndex = index;
            }

            _messenger.Publish(new DoEventsMessage(this));
        }

        /// <summary>
        /// OrderBy is a stable sort, so connections of the same type keep their relative order.
        /// </summary>
        protected void ValidateGroup()
        {
            _connectionsGroup = new ObservableCollection<ConnectionBase>(_connectionsGroup.OrderBy(e => e.Type));
            UpdateUsedGroups();
        }

        protected void UpdateUsedGroups()
        {
            // Every item gets a new ModelGroup with its own id and title plus the distinct group
            // ids found across the whole list.
            var usedGroups = _connectionsGroup.Cast<IGroupedModel>().Select(d => d.Group.GroupId).Distinct();
            for (int i = 0; i < _connectionsGroup.Count; i++)
            {
                IGroupedModel item = _connectionsGroup[i];
                item.Group = new ModelGroup(item.Group.GroupId, item.Group.GroupTitle, usedGroups);
            }
        }

        public override void ViewAppearing()
        {
            // RemovedItem is set to true here as well as after every remove, edit, or cancelled
            // add.
            RemovedItem = true;
            base.ViewAppearing();
        }

        public override Task Initialize()
        {
            var result = base.Initialize();
            _resetConnections = true;
            // The snapshot clones each connection, so later edits to the live items do not alter
            // what CloseCommand restores.
            _startingConnections = ConnectionsGroup.Select(c => c.Clone() as ConnectionBase).ToList();
            return result;
        }

        protected virtual void InitializeAppConfiguration()
        {
            // Clearing first prevents duplicates on repeated calls. If the configuration has the
            // wrong type, the list stays empty.
            ConnectionsGroup.Clear();
            if (!(_appConfigurationService.GetConfiguration() is AppConfigurationBase appConfiguration))
                return;

            foreach (var connection in appConfiguration.OsmConnections)
            {
                ConnectionsGroup.Add(connection);
            }
        }

        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
        }
    }
}
