/*
 * Hosts the main window's state for a device-configuration app built on MvvmCross: the right-hand
 * command menu, the left-hand tab list, the content area, search and layout flags. Prepare builds
 * the right menu. Messenger handlers then drive the rest: PrepareApplication builds the left tabs
 * from the current device context, and Initialize picks the summary tab and shows the
 * monitoring-channel tabs. ChangeProtocol and ChangeChannels add or remove tabs as the protocol
 * and channel selection change. Selecting a left item goes through the LeftMenuSelectedItem setter
 * into SetContent, which runs per-view checks before NavigateTo. NavigateTo queues views that
 * implement IContextUpdater in _updateQueue, so their edits are written into the current context
 * on the next navigation or OpenedViewUpdateContext call.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Tcl.Domain.Rules;
using VALNOTEC.Config.Two.Core.Factories;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels.ConfigurationViewModels;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.MenuModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using MvvmCross;
using MvvmCross.Navigation;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Most behaviour is reached through messenger messages subscribed in the constructor, so the
    /// order in which other components publish them decides the order of setup.
    /// </summary>
    public class MainViewModel : BaseViewModel
    {
        private ObservableCollection<MenuItemBaseModel> _leftMenuTabs;

	    public ObservableCollection<MenuItemBaseModel> LeftMenuTabs
	    {
		    get { return _leftMenuTabs; }
		    set { SetProperty(ref _leftMenuTabs, value); }
	    }

	    private MenuItemBaseModel _mainTab;

	    public MenuItemBaseModel MainTab
	    {
		    get { return _mainTab; }
		    set { SetProperty(ref _mainTab, value); }
	    }

	    private IList<MenuItemBaseModel> _rightMenuTabs;

	    public IList<MenuItemBaseModel> RightMenuTabs
	    {
		    get { return _rightMenuTabs; }
		    // RightMenuUpdated is raised on every assignment, including when SetProperty finds the
		    // list unchanged.
		    set
		    {
                SetProperty(ref _rightMenuTabs, value);
			    RightMenuUpdated?.Invoke(this, EventArgs.Empty);
            }
	    }

        /// <summary>
        /// Holds the full command list; RightMenuModelsStart holds the subset without
        /// HiddenInStartView. Both are filled once in PrepareRightMenu.
        /// </summary>
        public IList<MenuItemBaseModel> RightMenuModelsDevice { get; private set; }
		public IList<MenuItemBaseModel> RightMenuModelsStart { get; private set; }

	    public event EventHandler RightMenuUpdated;

        public bool WasMenuShownOnForceHide { get; set; } = true;

	    private object _content;

	    public object Content
	    {
		    get => _content;
		    set => SetProperty(ref _content, value);
	    }

	    private string _headerText;

	    public string HeaderText
	    {
		    get => _headerText;
		    set => SetProperty(ref _headerText, value);
	    }

		private double _leftMenuWidth;

	    public double LeftMenuWidth
	    {
		    get => _leftMenuWidth;
		    set => SetProperty(ref _leftMenuWidth, value);
	    }

	    private int _leftMenuIndex;

	    public int LeftMenuZIndex
	    {
		    get => _leftMenuIndex;
		    set => SetProperty(ref _leftMenuIndex, value);
	    }

	    private bool _tabsVisibility;

	    public bool TabsVisibility
	    {
		    get => _tabsVisibility;
		    set => SetProperty(ref _tabsVisibility, value);
	    }

	    private bool _tabsHidden;

	    public bool TabsHidden
	    {
		    get => _tabsHidden;
		    set => SetProperty(ref _tabsHidden, value);
	    }

	    private bool _forceLeftMenuHidden;

	    public bool ForceLeftMenuHidden
	    {
		    get => _forceLeftMenuHidden;
		    set => SetProperty(ref _forceLeftMenuHidden, value);
	    }

	    private int _contentColumnIndex;

	    public int ContentColumnZIndex
	    {
		    get => _contentColumnIndex;
		    set => SetProperty(ref _contentColumnIndex, value);
	    }

	    private int _contentColumnSpan;

	    public int ContentColumnSpan
	    {
		    get => _contentColumnSpan;
		    set => SetProperty(ref _contentColumnSpan, value);
	    }

	    private string _filterText;

        /// <summary>
        /// Equal values are ignored. Clearing a non-empty filter first restores the previous
        /// selection, which also resets _filterText through the LeftMenuSelectedItem setter. Any
        /// non-empty value opens the search view through Search.
        /// </summary>
        public string FilterText
	    {
		    get => _filterText;
		    set
		    {
				if(value == _filterText)
					return;
			    if(string.IsNullOrEmpty(value) && !string.IsNullOrEmpty(_filterText))
					LeftMenuSelectedItem = _leftMenuSelectedItemLast;
			    SetProperty(ref _filterText, value);
				Search(_filterText);
		    }
	    }

	    private bool _inStartView;

	    public bool InStartView
	    {
		    get => _inStartView;
		    set
		    {
			    SetProperty(ref _inStartView, value);
			    // The flag is copied to the static WindowHelper so that code holding no reference
			    // to this view model can read it.
			    Utils.WindowHelper.InStartView = value;
		    }
	    }

		private int _leftMenuSelectedIndex;

	    public int LeftMenuSelectedIndex
	    {
		    get => _leftMenuSelectedIndex;
		    set => SetProperty(ref _leftMenuSelectedIndex, value);
	    }
		
		/// <summary>
		/// Last non-null selection before the current one. It is restored when the filter is
		/// cleared or when a view's BeforeNavigate declines.
		/// </summary>
		private object _leftMenuSelectedItemLast;

        private object _leftMenuSelectedItem;

	    public object LeftMenuSelectedItem
	    {
		    get => _leftMenuSelectedItem;
		    // A non-null selection writes the backing field directly, so the filter is cleared
		    // without triggering Search. FilterText change is still raised even for null.
		    // Selecting the item that is already selected returns early, so its content is not
		    // shown again. A null selection is stored and passed to SetContent, where it matches
		    // no case.
		    set
		    {
			    if(value != null)
					_filterText = string.Empty;
				RaisePropertyChanged(() => FilterText);
			    if (_leftMenuSelectedItem != null && _leftMenuSelectedItem.Equals(value))
				    return;
			    if (_leftMenuSelectedItem != null)
				    _leftMenuSelectedItemLast = _leftMenuSelectedItem;
			    SetProperty(ref _leftMenuSelectedItem, value);
				SetContentCommand(value);
		    }
	    }

	    public ConfigurationTitle ConfigurationTitle { get; set; }

        /// <summary>
        /// Holds at most one updater: NavigateTo drains the queue before enqueuing the new view.
        /// OpenedViewUpdateContext peeks at it, ChangeChannels filters channel tabs out of it, and
        /// ClearConfiguration empties it.
        /// </summary>
        private Queue<IContextUpdater> _updateQueue = new Queue<IContextUpdater>();
        private readonly IDataContext _context;
        private readonly IConfigurationService _configurationService;
        private readonly IAppConfigurationService _appConfigurationService;
        private readonly IDeviceService _deviceService;
        private MenuItemModel _summaryMenuItem;
        private NewConfigurationViewModel _newConfigurationViewModel;
        private StartViewModel _startViewModel;
        private BaseViewModel _connectionChannelsViewModel;
        private IList<MenuItemModel> _connectionChannelsTabs;
        private IList<MenuItemModel> _valnotecProtocolTabs;
        private IList<MenuItemModel> _siaDc09ProtocolTabs;
        private IList<MenuItemModel> _leftMenuItemModels;
        /// <summary>
        /// The device's monitoring channels, taken in Initialize. It stays null until then, and
        /// code that reads it checks for null or runs only after initialization.
        /// </summary>
        private ICollection<IChannel> _selectedChannels;
        /// <summary>
        /// Set on the first StartViewInitializedMessage. It also gates LeftMenuItemsChangedMessage
        /// in ChangeProtocol.
        /// </summary>
        private bool _isApplicationInitialized;
        
        public MainViewModel(IDataContext context, 
		    IConfigurationService configurationService, IAppConfigurationService appConfigurationService, IDeviceService deviceService)
        {
            _context = context;
            _configurationService = configurationService;
            _appConfigurationService = appConfigurationService;
            _deviceService = deviceService;

            // Handlers passed MvxReference.Strong are kept alive by the messenger; the others use
            // its default reference kind. Subscribe runs a handler on the publisher's thread,
            // while SubscribeOnMainThread marshals it to the UI thread.
            _subscriptionTokens.Add(_messenger.Subscribe<StartViewInitializedMessage>(StartViewInitialized));
            _subscriptionTokens.Add(_messenger.Subscribe<ClearConfigurationMessage>(ClearConfiguration, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<PrepareApplicationToNewConfigurationMessage>(PrepareApplication, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<WrongConfigurationMessage>(WrongConfiguration, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<UpdateTitleMessage>(UpdateTitle, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<LeftMenuSelectMessage>(SetLeftMenuItem, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<ShowConnectionChannelsDialogMessage>(ShowConnectionChannelsDialog, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<ConnectionChannelsChangedMessage>(ChangeConnectionChannels, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<ProtocolChangedMessage>(ChangeProtocol, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<ConfigurationLoadedMessage>(ConfigurationLoaded, MvxReference.Strong));
			_subscriptionTokens.Add(_messenger.SubscribeOnMainThread<ShowDialogInMainViewMessage>(ShowDialogInMainView));
			_subscriptionTokens.Add(_messenger.Subscribe<UpdateCurrenctContextMessage>(UpdateCurrentContext, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<RefreshSummaryMessage>(UpdateConnectionChannelsContext, MvxReference.Strong));
			_subscriptionTokens.Add(_messenger.SubscribeOnMainThread<ConfigurationFailedToInitializeMessage>(ConfigurationFailedToLoad, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.SubscribeOnMainThread<ConfigurationFullyInitializedMessage>(ConfigurationFullyInitialized, MvxReference.Strong));
        }

        /// <summary>
        /// Leaves the start view and asks the window to refresh its right menu. It then selects the
        /// summary tab, which runs SetContent for it through the setter.
        /// </summary>
        private void ConfigurationFullyInitialized(ConfigurationFullyInitializedMessage message)
        {
            InStartView = false;
            RightMenuUpdated?.Invoke(this, EventArgs.Empty);
            LeftMenuSelectedIndex = 1;
            LeftMenuSelectedItem = _summaryMenuItem;
        }

	    /// <summary>
	    /// Returns to the start view when a configuration cannot be initialized.
	    /// </summary>
	    private void ConfigurationFailedToLoad(ConfigurationFailedToInitializeMessage message)
	    {
			InStartView = true;
		    RightMenuUpdated?.Invoke(this, EventArgs.Empty);
		    _navigationService.Navigate(_startViewModel);
        }

        /// <summary>
        /// The dialog shows as an error unless the message marks it as an alert; it has no OK or
        /// connection button.
        /// </summary>
        private async void ShowDialogInMainView(ShowDialogInMainViewMessage message)
        {
			var viewModel = Mvx.IoCProvider.IoCConstruct<InfoDialogViewModel>();
            viewModel.Title = message.Header;
            viewModel.InfoMessage = message.Text;
			viewModel.IsError = !message.IsAlert;
	        viewModel.IsAlert = message.IsAlert;
            viewModel.IsOk = false;
            viewModel.DisplayConnectionButton = false;
			await _navigationService.Navigate(viewModel);
        }

        private void ChangeConnectionChannels(ConnectionChannelsChangedMessage message)
        {
            ChangeChannels(message.UpdateContext);
        }

		private void ChangeProtocol(ProtocolChangedMessage message)
        {
			// Tab edits run on the GUI thread because LeftMenuTabs is an observable collection
			// bound to the view.
			WindowHelper.ExecuteOnGuiThread(() => {
				switch(message.ProtocolType) {
				case MonitoringStationProtocolType.ValnotecOsm:
					foreach (var valnotecTab in _valnotecProtocolTabs) {
						if(LeftMenuTabs.Contains(valnotecTab))
							continue;
						switch (valnotecTab.Type)
						{
							case MenuItemType.ConnectionChannelRtc:
								// The RTC channel tab is added only when its channel type is among
								// the selected channels, the tab is not marked hidden for
								// installers, and the user is not an installer.
								if(!_selectedChannels.Any(c => (valnotecTab.Content as IConnectionChannel)?.ChannelType == c.Type)
								   || valnotecTab.HiddenForInstaller
								   || _context.CurrentContext.AuthorizationType == AuthorizationType.Installer)
									continue;
								LeftMenuTabs.Add(valnotecTab);
								break;
							case MenuItemType.Protocol:
								// The protocol tab goes directly after the Global tab. For
								// example, with Global at index 3 it is inserted at 4; with no
								// Global tab, IndexOf(null) gives -1 and the tab goes to index 0.
								var itemIndex = LeftMenuTabs.IndexOf(LeftMenuTabs.SingleOrDefault(tab => tab.Type == MenuItemType.Global));
								LeftMenuTabs.Insert(itemIndex + 1, valnotecTab);
								break;
						}
					}
					// Switching to the valnotec protocol removes every SIA DC-09 tab. The other
					// branch does the reverse, so only one protocol's tabs are shown at a time.
					foreach (var siaDc09Tab in _siaDc09ProtocolTabs)
					{
						LeftMenuTabs.Remove(siaDc09Tab);
					}
					break;
				case MonitoringStationProtocolType.SiaIpDc09:
					foreach (var siaDc09Tab in _siaDc09ProtocolTabs)
					{
						if(LeftMenuTabs.Contains(siaDc09Tab))
							continue;
						// Only the SiaDc09Protocol tab is inserted here, directly after the Global
						// tab, in the same way as the valnotec protocol tab.
						if (siaDc09Tab.Type != MenuItemType.SiaDc09Protocol)
							continue;
						var itemIndex = LeftMenuTabs.IndexOf(LeftMenuTabs.SingleOrDefault(tab => tab.Type == MenuItemType.Global));
						LeftMenuTabs.Insert(itemIndex + 1, siaDc09Tab);
					}
					foreach (var valnotecTab in _valnotecProtocolTabs)
					{
						LeftMenuTabs.Remove(valnotecTab);
					}
					break;
				}
				// Before the first start-view initialization, listeners are not told the left menu
				// changed.
				if(_isApplicationInitialized)
					_messenger.Publish(new LeftMenuItemsChangedMessage(this));
			});
        }

	    private async void ShowConnectionChannelsDialog(ShowConnectionChannelsDialogMessage obj)
		{
			// The channel dialog exists only after PrepareApplication found a ConnectionChannels
			// tab; before that the request is ignored.
			if(_connectionChannelsViewModel == null)
				return;
			if(await _connectionChannelsViewModel.BeforeNavigate())
			    await NavigateTo(_connectionChannelsViewModel);
		}
        
        /// <summary>
        /// Builds the right menu and sets the default layout: the left menu at full width in column
        /// z-order 0, and the content in its own single column above it. It then asks for the app
        /// configuration to be initialized.
        /// </summary>
        public override void Prepare()
        {
            PrepareRightMenu();
            TabsVisibility = true;
            TabsHidden = false;
            LeftMenuWidth = double.PositiveInfinity;
            LeftMenuZIndex = 0;
            ContentColumnZIndex = 1;
            ContentColumnSpan = 1;
            _messenger.Publish(new InitializeAppConfigurationMessage(this));
        }

        private void StartViewInitialized(StartViewInitializedMessage message)
        {
            // On the first call, the start view is shown and an update check runs on the thread
            // pool after a one-second sleep. The flag is set at once, without waiting for the
            // check. Later calls only republish the menu change and the current title.
            if (!_isApplicationInitialized)
            {
                InStartView = true;
                _navigationService.Navigate(_startViewModel);
                Task.Run(() =>
                {
                    Thread.Sleep(1000);
                    if (Mvx.IoCProvider.Resolve<IUpdateService>().IsNewerVersionAvailable(true))
                        _navigationService.Navigate<NewApplicationVersionDialogViewModel>();
                });
                _isApplicationInitialized = true;
            }
            else
            {
                _messenger.Publish(new LeftMenuItemsChangedMessage(this));
                _messenger.Publish(new UpdateTitleMessage(this, _configurationService.GetConfigurationTitle()));
            }
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            
            // Disposes each left-tab content and the channels view model after the base class has
            // disposed itself.
            if (_leftMenuItemModels != null)
                foreach (var menuModel in _leftMenuItemModels)
                    menuModel.Content?.Dispose();
            _connectionChannelsViewModel?.Dispose();
        }

        ////////////////////////////////////////////////////////////////////////////////////////////////////////////////

	    #region OPEN/CLOSE MENU

	    public void OpenTabsCommand()
	    {
		    // Toggles between a pinned menu and a collapsed one. When the menu is forced hidden
		    // and already collapsed, it cannot be reopened. Collapsing sets TabsHidden true,
		    // narrows the menu to LeftMenuHiddenWidth, raises it to z-index 2 and spans the
		    // content over two columns, so an expanded collapsed menu overlays the content.
		    if(ForceLeftMenuHidden && TabsHidden)
			    return;
		    TabsHidden = TabsVisibility;
		    TabsVisibility = !TabsVisibility;
		    LeftMenuWidth = TabsVisibility ? double.PositiveInfinity : Constants.LeftMenuHiddenWidth;
		    LeftMenuZIndex = TabsVisibility ? 0 : 2;
		    ContentColumnZIndex = TabsVisibility ? 1 : 0;
		    ContentColumnSpan = TabsVisibility ? 1 : 2;
        }

	    // true -> show, false -> hide
	    public void SlideTabsCommand(bool show)
	    {
			// Works only in collapsed mode: it widens or narrows the menu without changing z-order
			// or column span, so the slid-out menu floats over the content.
			if(!TabsHidden)
				return;
		    TabsVisibility = show;
		    LeftMenuWidth = show ? double.PositiveInfinity : Constants.LeftMenuHiddenWidth;
	    }

	    public void SetContentCommand(object obj)
	    {
		    // Always passes true for the title flag.
		    SetContent(obj, true);
	    }

	    public void ShowDialogCommand(object obj)
	    {
		    ShowMenuItemContent(obj);
	    }

	    private async void ShowMenuItemContent(object obj)
	    {
            // Only menu nodes that carry content are shown, and only when the content's
            // BeforeNavigate allows it.
            if (obj is MenuNodeModel menuNode)
            {
				if(menuNode.Content == null)
					return;
				if(await menuNode.Content.BeforeNavigate())
	                await NavigateTo(menuNode.Content);
            }
        }
		
        public async void SetContent(object obj, bool updateActionBarTitle)
        {
            // CurrentViewModel is recorded for every menu item, even one without content.
            // ChangeChannels reads it to tell whether a removed channel tab is on screen.
            if (obj is MenuItemModel menuViewModel)
                _configurationService.CurrentViewModel = menuViewModel.Content;
            switch(obj)
            {
                case MenuItemModel menuItem when menuItem.Content != null:
                {
                    if (menuItem.Content is ReadConfigurationViewModel readConfigurationViewModel)
                    {
                        // The open view's edits are pushed into the current context before
                        // reading. After a successful read, the title is rebuilt from the serial
                        // number when the device reports one.
                        OpenedViewUpdateContext();
                        if (await CanLoadNewConfig(null))
                        {
                            if (await readConfigurationViewModel.StartReadConfigurationCommand())
                                if (_context.CurrentContext.SerialNumber != null)
                                    _configurationService.UpdateTitle(_context.CurrentContext.SerialNumber.Value.ToString(), _context.ObservableDevice.Type, false);
                        }
                    }
                    else if (menuItem.Content is RestoreDefaultsViewModel restoreDefaultsViewModel)
                        await restoreDefaultsViewModel.RestoreDefaultsCommand();
                    else
                    {
                        if(menuItem.Content is IContextChecker)
                            OpenedViewUpdateContext();
                        if (menuItem.Content is WriteConfigurationDialogViewModel || menuItem.Content is ISaveConfigurationViewModel)
                        {
                            // Write and save first validate every field. On failure,
                            // WrongConfigurationMessage makes WrongConfiguration select the first
                            // invalid view, and nothing is written.
                            bool valid = ValidatorAssistant.ValidateFields(this, _messenger, _navigationService);
                            if (!valid)
                            {
                                _messenger.Publish(new WrongConfigurationMessage(this));
                                return;
                            }

                            if (_context.CpxObservableDevice != null)
                            {
                                // A smart-home rule with no actions or no events makes the user
                                // confirm before saving or writing; Cancel aborts.
                                var emptyRules = _context.CpxObservableDevice.SmartHomeConfiguration.Rules
                                    .Any(r => r.Actions.Count() == 0 || r.Events.Count() == 0);
                                var alertDialogViewModel = DialogAssistant.AskUser(DialogType.DiscardCurrentConfiguration);
					            alertDialogViewModel.Title = Resource.SmartHomeConfiguration;
					            alertDialogViewModel.ConfirmationMessage = Resource.EmptyRulesConfigurationSaveConfirmation;
                                if (emptyRules)
				                {
					                if (await _navigationService.Navigate<DialogResult>(alertDialogViewModel)
                                        == DialogResult.Cancel)
										return;
                                }
                            }
                        }

                        // Event history is navigated to directly. This skips NavigateTo, so the
                        // view is neither queued as an updater nor given the header text.
                        if (menuItem.Content is EventsHistoryViewModelBase)
                        {
                            menuItem.Content.ViewAppearing();
		                    await _navigationService.Navigate(menuItem.Content);
		                    return;
                        }

                        // Dialogs and the open-configuration view keep the current header text.
                        if (!(menuItem.Content is BaseDialogViewModel)
                            && !(menuItem.Content is IOpenConfigurationViewModel))
                            HeaderText = menuItem.Content.Title;
                        if (menuItem.Content is IOpenConfigurationViewModel)
                        {
                            // An open-configuration item continues into the generic branch below
                            // once this check passes.
                            if (!await CanLoadNewConfig(_context.FileContext))
                                return;
                        }

                        if (menuItem.Content is NewConfigurationViewModel)
                        {
                            if(await CanLoadNewConfig(_context.FileContext))
                                if(await menuItem.Content.BeforeNavigate())
                                    await NavigateTo(menuItem.Content);
                        }
                        else
                        {
                            // When the view declines navigation, the previous selection is
                            // restored. Through the setter, that shows the previous item's content
                            // again.
                            if(await menuItem.Content.BeforeNavigate())
                            await NavigateTo(menuItem.Content);
                            else
                                LeftMenuSelectedItem = _leftMenuSelectedItemLast;
                        }
                    }

                    break;
                }
                case MenuNodeModel menuNode when menuNode.Content != null:
                    ShowMenuItemContent(obj);
                    break;
            }
        }

	    #endregion

	    private void UpdateCurrentContext(UpdateCurrenctContextMessage message)
	    {
		    // Writes the open view's edits into the context without validating them.
		    OpenedViewUpdateContext(false);
	    }

		/// <summary>
		/// Does nothing while the start view is shown. Otherwise the last navigated updater writes
		/// its edits into the current context first. Events are then synchronized before connection
		/// channels and partitions, so those two see the updated event state.
		/// </summary>
		public void OpenedViewUpdateContext(bool validates = true)
        {
			if(InStartView)
				return;
			if(_updateQueue.Count > 0)
				_updateQueue.Peek().UpdateContext(_context.CurrentContext, validates);
            
		    SynchronizeEvents();
		    SynchronizeConnectionChannels();
		    SynchronizePartitions(validates);
        }

        private void SynchronizeConnectionChannels()
        {
            // The channels view is refreshed with validation on, whatever flag the caller used.
            var viewModel = LeftMenuTabs.FirstOrDefault(el => el.Content is ConnectionChannelsBaseViewModel);
            if(viewModel == null)
                return;
	        if(!(viewModel.Content is ConnectionChannelsBaseViewModel connectionChannelsViewModel))
                return;
			connectionChannelsViewModel.ViewAppearing();
			connectionChannelsViewModel.UpdateContext(_context.CurrentContext, true);
        }

        public async Task<bool> CanLoadNewConfig()
        {
	        // True unless the save prompt was cancelled; a No answer still allows loading.
	        return (await AskSaveCurrentConfiguration(_context.FileContext)) != DialogResult.Cancel;
		}

	    /// <summary>
	    /// Returns true for any argument without prompting, so the calls in SetContent always
	    /// continue.
	    /// </summary>
	    public async Task<bool> CanLoadNewConfig(IDevice checkedContext)
	    {
		    return true;
	    }

	    private async Task<DialogResult> AskSaveCurrentConfiguration(IDevice checkedContext)
        {
	        // With no reference device, the user is asked only when the current context differs
	        // from both the saved file and the device in detectors, system configuration or users.
	        // A match with either one returns No without a dialog.
	        if(checkedContext == null)
			{
				var configurationChanged = _configurationService.GetWhatWasChanged(_context.FileContext, _context.CurrentContext);
		        var deviceConfigurationChanged = _configurationService.GetWhatWasChanged(_context.DeviceContext, _context.CurrentContext);
		        if(!(configurationChanged.DetectorsGroup || configurationChanged.SystemConfiguration || configurationChanged.UsersGroup)
	               || !(deviceConfigurationChanged.DetectorsGroup || deviceConfigurationChanged.SystemConfiguration || deviceConfigurationChanged.UsersGroup))
		            return DialogResult.No;
			}
			else
			{
				// With a reference device, smart devices count as a change too.
				var configurationChanged = _configurationService.GetWhatWasChanged(checkedContext, _context.CurrentContext);
				if(!(configurationChanged.DetectorsGroup || configurationChanged.SystemConfiguration || configurationChanged.UsersGroup || configurationChanged.SmartDevices))
					return DialogResult.No;
			}
            var viewModel = DialogAssistant.AskUser(DialogType.YesNo);
            var result = await _navigationService.Navigate<DialogResult>(viewModel);
            // Any answer other than Yes or No, such as closing the dialog, becomes Cancel.
            if(result != DialogResult.Yes && result != DialogResult.No)
				result = DialogResult.Cancel;
	        return result;
        }

        private async Task<object> NavigateTo(BaseViewModel viewModel)
        {
            object result = null;
            // For a normal navigation, a content view, and a device with a context, the queued
            // updater writes its edits on the thread pool before the new view is queued. The
            // result is the navigation's bool.
            if (!viewModel.Renavigate)
            {
	            bool navigateResult = await _navigationService.Navigate(viewModel);
				result = navigateResult;
				if(_context.CurrentContext != null && _context.ObservableDevice != null && !(viewModel is BaseDialogViewModel))
				{
					await Task.Run(() => {
						while(_updateQueue.Count > 0)
							_updateQueue.Dequeue().UpdateContext(_context.CurrentContext);
					});
					if(viewModel is IContextUpdater)
						_updateQueue.Enqueue(viewModel as IContextUpdater);
				}
            }
            else if (viewModel.Renavigate) {
                // Re-navigating views run their own action. If nothing is selected afterwards
                // outside the start view, the summary tab is selected.
                result = await viewModel.RenavigateAction();
	            if(LeftMenuSelectedItem == null && !InStartView)
		            LeftMenuSelectedItem = _summaryMenuItem;
            }

            return result;
        }

        private void PrepareApplication(PrepareApplicationToNewConfigurationMessage message)
        {
	        // Runs on the publisher's thread. When the device supports a configurable code length,
	        // the stored length is clamped to 4 to 7: for example, 3 becomes 4, 9 becomes 7 and 5
	        // stays 5. Otherwise the length is 7.
	        int accessCodeLength =
                Mvx.IoCProvider.Resolve<IMemoryMapService>().GetParam<CpxUserCodeLength>(_context.CurrentContext.Config).Value;
	        _context.ObservableDevice.AccessCodeLength = _context.ObservableDevice.Support.AccessCodeLength ?
		        (accessCodeLength < 4 ? 4 : (accessCodeLength > 7 ? 7 : accessCodeLength)) : 7;
            var menuViewModel = LeftMenuFactory.GetLeftMenuItems(_context.CurrentContext);
            // Keeps only MenuItemModel entries, without nodes or separators, as the lookup list
            // used by later searches, validation and disposal.
            _leftMenuItemModels = menuViewModel.OfType<MenuItemModel>().ToList();
            LeftMenuTabs = new ObservableCollection<MenuItemBaseModel>(menuViewModel);
            var connectionChannelTab = _leftMenuTabs.SingleOrDefault(e => e.Type == MenuItemType.ConnectionChannels);
            if (connectionChannelTab != null)
            {
                _connectionChannelsViewModel = connectionChannelTab.Content;
                RefreshConnectionChannelsTabs();
            }
            RefreshProtocolTabs();
			// Counts completed preparations on the shared configuration service.
			_configurationService.DonePreparations++;
		}

        /// <summary>
        /// Valnotec protocol tabs are the Protocol and RTC channel tabs, and the SIA list holds the
        /// SiaDc09Protocol tab. An entry is null when its tab type is absent, and SingleOrDefault
        /// throws if a type appears twice.
        /// </summary>
        private void RefreshProtocolTabs()
        {
	        _valnotecProtocolTabs = new List<MenuItemModel>();
	        var valnotecProtocolAutoSynchronization = _leftMenuItemModels.SingleOrDefault(e => e.Type == MenuItemType.Protocol);
	        _valnotecProtocolTabs.Add(valnotecProtocolAutoSynchronization);
	        var valnotecProtocolChannels = _leftMenuItemModels.SingleOrDefault(e => e.Type == MenuItemType.ConnectionChannelRtc);
	        _valnotecProtocolTabs.Add(valnotecProtocolChannels);
	        
	        _siaDc09ProtocolTabs = new List<MenuItemModel>();
	        var siaDc09Protocol = _leftMenuItemModels.SingleOrDefault(e => e.Type == MenuItemType.SiaDc09Protocol);
	        _siaDc09ProtocolTabs.Add(siaDc09Protocol);
        }

	    private void UpdateConnectionChannelsContext(RefreshSummaryMessage message)
	    {
		    // Only shown tabs of selected channels are refreshed, without validation, and never
		    // for installers.
		    if(!message.RefreshChannels)
				return;
		    if (_context.CurrentContext.AuthorizationType != AuthorizationType.Installer && _selectedChannels != null)
            {
                foreach (var connectionChannel in _connectionChannelsTabs)
                {
                    var connectionChannelViewModel = connectionChannel.Content as IConnectionChannel;
                    if (_selectedChannels.Any(e => e.Type == connectionChannelViewModel.ChannelType) && connectionChannelViewModel.IsShown)
                        (connectionChannel.Content as IContextUpdater)?.UpdateContext(_context.CurrentContext, false);
                }
            }
        }

        private void RefreshConnectionChannelsTabs()
        {
	        // Channel tabs are collected in this fixed order. A type is skipped when it has no tab
	        // or when its content does not implement IConnectionChannel.
	        _connectionChannelsTabs = new List<MenuItemModel>();
            AddConnectionChannel(MenuItemType.Ethernet);
            AddConnectionChannel(MenuItemType.WiFi);
            AddConnectionChannel(MenuItemType.CellularNetwork);
            AddConnectionChannel(MenuItemType.ConnectionChannelRtc);
            AddConnectionChannel(MenuItemType.SmsMode);
        }

        private void AddConnectionChannel(MenuItemType type)
        {
            var element = _leftMenuItemModels.SingleOrDefault(e => e.Type == type);
            if(element == null)
                return;
            if(!(element.Content is IConnectionChannel))
                return;
            _connectionChannelsTabs.Add(element); 
        }

        ////////////////////////////////////////////////////////////////////////////////////////////////////////////////

        private void UpdateTitle(UpdateTitleMessage message)
        {
            ConfigurationTitle = message.ConfigurationTitle;
        }

        private void SetLeftMenuItem(LeftMenuSelectMessage message)
        {
            // Selects the first tab of the requested type, then passes the requested list item to
            // a view that can select items.
            var menuItem = LeftMenuTabs.OfType<MenuItemModel>()
                .FirstOrDefault(el => el.Type == message.MenuItemToSelect);
            if(menuItem == null)
                return;
            LeftMenuSelectedItem = menuItem;
            if (menuItem.Content is IListItemSelector itemSelector)
                itemSelector.SelectListItem(message.ListItemToSelect);
        }

        private void ClearConfiguration(ClearConfigurationMessage message)
        {
            if (_leftMenuItemModels != null)
            {
	            // The queue is emptied before contents are disposed, so no disposed view is later
	            // asked to update the context. The counter is incremented even when no menu exists
	            // yet.
	            _updateQueue.Clear();
                foreach (var menuModel in _leftMenuItemModels)
                    menuModel.Content?.Dispose();
                _connectionChannelsViewModel?.Dispose();
            }
			_configurationService.DoneClearances++;
		}

        private void ConfigurationLoaded(ConfigurationLoadedMessage message)
        {
            // Every tab is loaded from the new context before events are synchronized.
            foreach (var menuItem in LeftMenuTabs)
            {
                if(menuItem.Content is IContextUpdater updater)
                    updater.UpdateContext(_context.CurrentContext, message.ValidateErrors);
            }

	        SynchronizeEvents();
	        // The file and device snapshots are cloned after synchronization, so later change
	        // checks in AskSaveCurrentConfiguration compare against the synchronized state.
	        if (message.UpdateFileContext)
				_context.FileContext = _deviceService.GetDeviceClone(_context.CurrentContext);
	        if (message.UpdateDeviceContext) {
				_context.DeviceContext = _deviceService.GetDeviceClone(_context.CurrentContext);
			}

			if (_context.CurrentContext.Properties.Support.SmartHomeConfiguration)
				_messenger.Publish(new CheckMissingSmartHomeDevicesMessage(this));
        }
		
        public void SynchronizeEvents()
        {
	        // Synchronizers run in ascending SynchronizeOrder, and then the device service aligns
	        // the current context with the observable device.
	        foreach(var synchronizer in LeftMenuTabs.Select(el => el.Content).OfType<IEventsSynchronizer>()
		        .OrderBy(el => el.SynchronizeOrder))
		        synchronizer.SynchronizeEvents();
            _deviceService.Synchronize(_context.CurrentContext, _context.ObservableDevice);
        }
        
        public void SynchronizePartitions(bool validates)
        {
            foreach(var viewModel in LeftMenuTabs.Select(el => el.Content).OfType<IPartitionSynchronizer>())
                viewModel.RefreshPartitions(_context.CurrentContext, validates);
        }

        private void Initialize(NewConfigurationMessage message)
        {
            _appConfigurationService.SetAdminCode(null);
            // The admin code is reset for each new configuration. Single throws unless exactly one
            // summary tab exists.
            _selectedChannels = _context.ObservableDevice.MonitoringChannels;
			_summaryMenuItem = _leftMenuItemModels.Single(e => e.Type == MenuItemType.Summary);
	        MainTab = _summaryMenuItem;
            if (_context.CurrentContext.AuthorizationType == AuthorizationType.Installer)
            {
                // ToArray copies the matches so tabs can be removed while iterating.
                foreach (var menuItem in LeftMenuTabs.Where(e => e.HiddenForInstaller).ToArray())
                    LeftMenuTabs.Remove(menuItem);
                RaisePropertyChanged(() => LeftMenuTabs);
            }
            ChangeChannels();
        }

        private void WrongConfiguration(WrongConfigurationMessage message)
        {
            // By default the target is the tab whose content is the first invalid model. For an
            // invalid list element, its parent view is flagged, its row is selected and its index
            // saved, and the parent's tab becomes the target instead.
            var parentViewModel = _leftMenuItemModels.FirstOrDefault(m => m.Content == ValidatorAssistant.FirstWrongModel);
            var listValidatorModel = ValidatorAssistant.FirstWrongModel as IValidatorListElement;
            if (listValidatorModel != null)
            {
                var originView = listValidatorModel.ParentView as IRestoreFocusViewSkipper;
                if (originView != null)
                    originView.CalledFromValidationFail = true;
                var viewWithRemove = listValidatorModel.ParentView as IAddRemoveModel;
                if (viewWithRemove != null)
                {
                    viewWithRemove.RemovedItem = true;
                    viewWithRemove.ChangeSelectedItem(ValidatorAssistant.FirstWrongModel);
                    viewWithRemove.SavedIndex = listValidatorModel.ListViewIndex;
					parentViewModel = _leftMenuItemModels.FirstOrDefault(m => m.Content == listValidatorModel.ParentView);
                }
            }
            
            if (parentViewModel != null)
            {
                // Advanced sections are expanded so the invalid field is visible.
                if(parentViewModel.Content is IViewModelWithAdvancedScope vm)
                    vm.IsExpanded = true;
                LeftMenuSelectedItem = parentViewModel;
            }
        }

	    private async void Search(string filterText)
	    {
		    if(string.IsNullOrEmpty(filterText))
			    return;
		    var resultCollection = new List<SearchedElementsGroup>();
		    // The same list published in SearchMessage is handed to the search view as its result
		    // groups. Clearing the selection beforehand leaves the filter text in place.
		    _messenger.Publish(new SearchMessage(this, resultCollection, filterText));
		    var viewModel = Mvx.IoCProvider.IoCConstruct<SearchViewModel>();
		    LeftMenuSelectedItem = null;
		    var result = await _navigationService.Navigate<SearchInputModel, SearchedElement>(viewModel,
                new SearchInputModel
                {
                    SearchedElementsGroups = resultCollection,
                    Pattern = FilterText
                });
		    NavigateToSearchedElement(result);
	    }

		public async void StartSearching()
		{
			var viewModel = Mvx.IoCProvider.IoCConstruct<SearchViewModel>();
			// Opens the search view with no pattern or groups.
			var result = await _navigationService.Navigate<SearchInputModel, SearchedElement>(viewModel, null);
			NavigateToSearchedElement(result);
		}

		public async void NavigateToSearchedElement(SearchedElement searchedElement)
	    {
		    // A null result, such as a closed search dialog, does nothing.
		    if(searchedElement == null)
			    return;
		    var element = _leftMenuItemModels.FirstOrDefault(m => m.Content == searchedElement.ViewModel);
		    if(element != null)
		    {
			    LeftMenuSelectedItem = element;
			    if(element.Content is IAddRemoveModel addRemoveView)
				    addRemoveView.ChangeSelectedItem(searchedElement.SubViewModel);
			    SearchAssistant.SearchedElement = searchedElement;
			    SearchAssistant.Search();
		    }
		    // For a result inside a tabbed view, the parent tab is selected and its inner tab set.
		    // The sub-item is selected only after a 200 ms pause off the UI thread, and the match
		    // is then highlighted.
		    if(searchedElement.ViewModel is ISearchResultTabViewModel smartTabModel)
		    {
			    element = _leftMenuItemModels.FirstOrDefault(m => m.Content == smartTabModel.MainModel);
			    LeftMenuSelectedItem = element;
			    if(element.Content is ITabViewModel tabsView)
			    {
				    tabsView.SelectedTab = smartTabModel.TabModel;
					await Task.Run(() => Thread.Sleep(200));
				    if(smartTabModel.TabModel is IAddRemoveModel addRemoveView)
					    addRemoveView.ChangeSelectedItem(searchedElement.SubViewModel);
			    }
			    SearchAssistant.SearchedElement = searchedElement;
			    SearchAssistant.Search();
		    }
	    }

		private void ChangeChannels(bool updateContext = false)
        {
            // The current selection is remembered so it can be restored after the channel tabs are
            // rebuilt.
            var oldMenuItem = LeftMenuSelectedItem;
            var valnotecCommunicators = _leftMenuTabs.SingleOrDefault(e => e.Type == MenuItemType.ConnectionChannels);
            if (valnotecCommunicators == null)
            {
                _messenger.Publish(new LeftMenuItemsChangedMessage(this));
                return;
            }
			WindowHelper.ExecuteOnGuiThread(() => {
				// Channel tabs are dropped from the update queue before removal, so a hidden tab's
				// view is not asked to write into the context later.
				_updateQueue = new Queue<IContextUpdater>(_updateQueue.Except(_connectionChannelsTabs.Select(c => c.Content as IContextUpdater)));
				foreach (var connectionChannel in _connectionChannelsTabs)
				{
					((IConnectionChannel)(connectionChannel.Content)).IsShown = false;
					LeftMenuTabs.Remove(connectionChannel);
				}
			});
            // Shown channels are inserted directly after the ConnectionChannels tab.
            int addIndex = LeftMenuTabs.IndexOf(valnotecCommunicators) + 1;
            bool setSummary = false;
            var channelsToAdd = new SortedDictionary<int, MenuItemModel>();
            if (_context.CurrentContext.AuthorizationType != AuthorizationType.Installer && _selectedChannels != null)
            {
                foreach (var connectionChannel in _connectionChannelsTabs)
                {
                    var connectionChannelViewModel = (IConnectionChannel)connectionChannel.Content;
                    var channel = _selectedChannels.FirstOrDefault(e => e.Type == connectionChannelViewModel.ChannelType);
                    // Under SIA DC-09, a channel tab that is also in the valnotec protocol list
                    // stays hidden even when its channel is selected.
                    var skipChannel = _context.ObservableDevice.ProtocolType == MonitoringStationProtocolType.SiaIpDc09 &&
					                  _valnotecProtocolTabs.Contains(connectionChannel);
                    if (channel != null && !skipChannel)
                    {
                        // Equal priorities are pushed up until free, and this changes the
                        // channel's stored Priority. For example, priorities 1, 1 and 2 become 1,
                        // 2 and 3. The sorted dictionary then inserts the tabs in that order.
                        while (channelsToAdd.ContainsKey(channel.Priority))
                        {
							channel.Priority++;
                        }
                        channelsToAdd.Add(channel.Priority, connectionChannel);
						connectionChannelViewModel.IsShown = true;
                    }
                    else if(_configurationService.CurrentViewModel == connectionChannelViewModel)
                    {
                        LeftMenuSelectedItem = _summaryMenuItem;
                        setSummary = true;
                    }
                }
                WindowHelper.ExecuteOnGuiThread(() =>
                {
	                foreach (var pair in channelsToAdd)
	                {
		                LeftMenuTabs.Insert(addIndex++, pair.Value);
	                }
                });
            }
			if(!setSummary)
            if(oldMenuItem is MenuItemModel item)
				LeftMenuSelectedItem = item;

            RaisePropertyChanged(() => LeftMenuTabs);

            _messenger.Publish(new LeftMenuItemsChangedMessage(this));
            // With updateContext set, the channels view pushes its state into the context after
            // the tabs change.
            if (updateContext && _connectionChannelsViewModel is IContextUpdater contextUpdater)
                contextUpdater.UpdateContext(_context.CurrentContext);
        }

        private void PrepareRightMenu()
        {
            // The connection settings dialog is registered as the singleton BaseDialogViewModel so
            // other components resolve this same instance.
            _newConfigurationViewModel = Mvx.IoCProvider.IoCConstruct<NewConfigurationViewModel>();
            _startViewModel = new StartViewModel(this, _context);
            var connectionSettingsViewModel = (BaseDialogViewModel)Mvx.IoCProvider.Resolve<IConnectionSettingsViewModel>();
            Mvx.IoCProvider.RegisterSingleton<BaseDialogViewModel>(connectionSettingsViewModel);
            RightMenuModelsDevice = new List<MenuItemBaseModel>
            {
				new MenuNodeModel { Text = Resource.Configuration.ToUpper(), HiddenInStartView = true },
                new MenuItemModel {Content = _newConfigurationViewModel, IconName = "Plus", Shortcut = "Ctrl+N", HiddenInStartView = true},
                new MenuItemModel {Content = (BaseViewModel) Mvx.IoCProvider.Resolve<IOpenConfigurationViewModel>(), IconName = "FolderDownload", Shortcut = "Ctrl+O", HiddenInStartView = true},
                new MenuItemModel {Content = (BaseDialogViewModel) Mvx.IoCProvider.Resolve<ISaveConfigurationViewModel>(), IconName = "FolderUpload", Shortcut = "Ctrl+S", HiddenInStartView = true, DisabledInStartView = true},
                new MenuSeparatorModel { HiddenInStartView = true },
				new MenuNodeModel { Text = Resource.ControlPanel.ToUpper() },
                new MenuItemModel {Content = Mvx.IoCProvider.IoCConstruct<ControlPanelViewModel>(), IconName = "Monitor", Shortcut = "Ctrl+M" },
                new MenuItemModel {Content = Mvx.IoCProvider.IoCConstruct<ReadConfigurationViewModel>(), IconName = "ArrowCollapseDown", Shortcut = "Ctrl+R", HiddenInStartView = true},
                new MenuItemModel {Content = Mvx.IoCProvider.IoCConstruct<WriteConfigurationDialogViewModel>(1), IconName = "ArrowExpandUp", Shortcut = "Ctrl+W", HiddenInStartView = true, DisabledInStartView = true},
                new MenuItemModel {Content = (BaseDialogViewModel) Mvx.IoCProvider.Resolve<IEventsHistoryViewModel>(), IconName = "IconHistoryWithoutShield", Shortcut = "Ctrl+H" },
                new MenuItemModel {Content = (BaseDialogViewModel) Mvx.IoCProvider.Resolve<IFirmwareUpdateViewModel>(), IconName = "IconFirmwareWithoutShield", Shortcut = "Ctrl+U" },
                new MenuItemModel {Content = Mvx.IoCProvider.IoCConstruct<RestoreDefaultsViewModel>(), IconName = "Reload", Shortcut = "Ctrl+D" },
                new MenuSeparatorModel(),
                new MenuItemModel {Content = connectionSettingsViewModel, IconName = "SwapVertical", Shortcut = "Ctrl+Q" },
                new MenuItemModel {Content = (BaseDialogViewModel) Mvx.IoCProvider.Resolve<IApplicationSettingsViewModel>(), IconName = "Settings", Shortcut = "Ctrl+P"},
                new MenuItemModel {Content = Mvx.IoCProvider.IoCConstruct<InfoViewModel>(), IconName = "HelpCircleOutline", Shortcut = "Ctrl+I" }
            };
			// Of the 16 entries, the 7 marked HiddenInStartView are left out of the start list.
			// Save and write are also disabled in the start view.
			RightMenuModelsStart = RightMenuModelsDevice.Where(m => !m.HiddenInStartView).ToList();
			// Assigning the full list raises RightMenuUpdated.
			RightMenuTabs = RightMenuModelsDevice;
        }

	    public bool ShouldDisplayWirelessSettingsInfoFor(MenuItemBaseModel viewModel)
	    {
		    // There is no notice without a context or when the device does not need a wired
		    // connection to save settings.
		    if(_context.CurrentContext == null || !_context.CurrentContext.Properties.Support.SettingsSavedByWiredConnectionOnly)
			    return false;
		    MenuItemType viewModelType = viewModel.Type;
		    // For the ConnectionChannels group, the decision uses the selected tab. With no tab,
		    // it falls back to Global, which gives false.
		    if(viewModelType == MenuItemType.ConnectionChannels)
			    viewModelType = (LeftMenuSelectedItem as MenuItemBaseModel)?.Type ?? MenuItemType.Global;
		    switch(viewModelType)
		    {
			    case MenuItemType.Ethernet:
			    case MenuItemType.ConnectionChannelRtc:
				    return true;
			    default:
				    return false;
		    }
	    }

	    public async void ShowWirelessSettingsDialog()
	    {
		    var viewModel = Mvx.IoCProvider.IoCConstruct<SavingWirelessSettingsDialogViewModel>();
			// The dialog gets true as its parameter and a new token that is never cancelled.
			await _navigationService.Navigate<object, DialogResult>(viewModel, true, null, new CancellationTokenSource().Token);
	    }
	}
}
