/*
 * Backs the SMS settings page, whose state is SMS options, forwarding rules, authorized command
 * numbers, notification numbers and custom message texts. These are loaded from the device
 * configuration whenever a NewConfigurationMessage arrives, edited through dialogs, and written
 * back to a device in UpdateContext. Slot tables are read with empty slots dropped and written
 * back packed from slot 0, with the remaining slots blanked or filled with a marker. Custom
 * message texts also populate a tree of per-event combo boxes, where item 0 is None and item k+1
 * is text k. SynchronizeEvents turns those choices and each notification's event selection into
 * SmsTextIndex and an SmsNumber bit mask on the monitoring events. The four list selections are
 * kept mutually exclusive, and SearchMessage requests are answered with matches from the option
 * groups and the lists.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using System.Threading.Tasks;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.Events;
using GaltaLio.Domain.Groups;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.Sms;
using GaltaLio.Factories;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
	/// <summary>
	/// The option item models are created once in the constructor, but the four observable lists
	/// and the event combo tree exist only after Initialize has handled a configuration.
	/// UpdateContext, SynchronizeEvents and Search all read those lists, so a configuration must
	/// have been loaded before any of them is called.
	/// </summary>
	public class SmsSettingsViewModel : BaseViewModel, IAddRemoveModel, IAddRemoveModelExtended, IContextUpdater, IEventsSynchronizer
	{
		#region Public Properties
		private GroupListItemModel _optionsGroup;
		private GroupListItemModel _smsEventsGroup;
		private GroupListItemModel _validityPeriodGroup;
		private GroupListItemModel _limitsGroup;
		/// <summary>
		/// Set from the current authorization type on every configuration load; true only for
		/// installer logins.
		/// </summary>
		private bool _isInstallerMode;
		private ObservableCollection<SmsNotificationModel> _smsNotifications;
		private ObservableCollection<AuthorizedPhoneNumberModel> _authorizedPhoneNumbers;
		private ObservableCollection<SmsForwardModel> _smsForwards;
		private ObservableCollection<SmsCustomMessageModel> _smsMessagesCustom;
		/// <summary>
		/// Each selected index is -1 when its list has no selection; at most one of the four is 0
		/// or more at a time.
		/// </summary>
		private int _selectedIndexSmsForward;
		private int _selectedIndexAuthorizedNumber;
		private int _selectedIndexSmsNotification;
		private int _selectedIndexSmsMessage;

		public GroupListItemModel OptionsGroup
		{
			get => _optionsGroup;
			set => SetProperty(ref _optionsGroup, value);
		}

		public GroupListItemModel SmsEventsGroup
		{
			get => _smsEventsGroup;
			set => SetProperty(ref _smsEventsGroup, value);
		}

		public GroupListItemModel ValidityPeriodGroup
		{
			get => _validityPeriodGroup;
			set => SetProperty(ref _validityPeriodGroup, value);
		}
		public GroupListItemModel LimitsGroup
		{
			get => _limitsGroup;
			set => SetProperty(ref _limitsGroup, value);
		}

		public bool IsInstallerMode
		{
			get => _isInstallerMode;
			set => SetProperty(ref _isInstallerMode, value);
		}

		public ObservableCollection<SmsNotificationModel> SmsNotifications
		{
			get => _smsNotifications;
			set => SetProperty(ref _smsNotifications, value);
		}

		public ObservableCollection<AuthorizedPhoneNumberModel> AuthorizedPhoneNumbers
		{
			get => _authorizedPhoneNumbers;
			set => SetProperty(ref _authorizedPhoneNumbers, value);
		}

		public ObservableCollection<SmsForwardModel> SmsForwards
		{
			get => _smsForwards;
			set => SetProperty(ref _smsForwards, value);
		}

		public ObservableCollection<SmsCustomMessageModel> SmsMessagesCustom
		{
			get => _smsMessagesCustom;
			set => SetProperty(ref _smsMessagesCustom, value);
		}

		public int SelectedIndexSmsForward
		{
			get => _selectedIndexSmsForward;
			set
			{
				// Selecting a row (value 0 or more) in this list clears the other three lists.
				// Setting -1 only clears this list, and because -1 never clears the others, the
				// nested setter calls stop after one level.
				if (value >= 0)
				{
					SelectedIndexAuthorizedNumber = -1;
					SelectedIndexSmsNotification = -1;
					SelectedIndexSmsMessage = -1;
				}
				// SavedIndex records the last index set on any of the four lists, including -1. It
				// is set after the other lists are cleared, so that clearing does not overwrite it.
				SavedIndex = value;

				SetProperty(ref _selectedIndexSmsForward, value);
			}
		}

		public int SelectedIndexAuthorizedNumber
		{
			get => _selectedIndexAuthorizedNumber;
			set
			{
				// Same exclusivity rule as SelectedIndexSmsForward: a real row here clears the
				// other three selections.
				if (value >= 0)
				{
					SelectedIndexSmsForward = -1;
					SelectedIndexSmsNotification = -1;
					SelectedIndexSmsMessage = -1;
				}
				SavedIndex = value;

				SetProperty(ref _selectedIndexAuthorizedNumber, value);
			}
		}

		public int SelectedIndexSmsNotification
		{
			get => _selectedIndexSmsNotification;
			set
			{
				// Same exclusivity rule as SelectedIndexSmsForward, applied to the notification
				// list.
				if (value >= 0)
				{
					SelectedIndexAuthorizedNumber = -1;
					SelectedIndexSmsForward = -1;
					SelectedIndexSmsMessage = -1;
				}
				SavedIndex = value;

				SetProperty(ref _selectedIndexSmsNotification, value);
			}
		}

		public int SelectedIndexSmsMessage
		{
			get => _selectedIndexSmsMessage;
			set
			{
				// Same exclusivity rule as SelectedIndexSmsForward, applied to the custom message
				// list.
				if (value >= 0)
				{
					SelectedIndexAuthorizedNumber = -1;
					SelectedIndexSmsForward = -1;
					SelectedIndexSmsNotification = -1;
				}
				SavedIndex = value;

				SetProperty(ref _selectedIndexSmsMessage, value);
			}
		}
		#endregion

		#region Private fields
		/// <summary>
		/// Option items bound to the view; their Checked, SelectedItem and Value hold the edited
		/// state between Initialize and UpdateContext.
		/// </summary>
		private readonly CheckableListItemModel _isCallBeforeSendingSms;
		private readonly CheckableListItemModel _isRemoveUnsentSms;
		private readonly ComboBoxListItemModel _restrictionKind;
		private readonly ComboBoxListItemModel _testsSentToServerPeriodically;
		private readonly ComboBoxListItemModel _eventsSentToServerPeriod;
		private readonly ComboBoxListItemModel _eventsSentToUserPeriod;
		private readonly ComboBoxListItemModel _answersForSMSCommandsPeriod;
		private readonly CheckableListItemModel _isLimits;
		private readonly CheckableListItemModel _isCyclicTestsSendToServer;
		private readonly CheckableListItemModel _isEventsSentToServer;
		private readonly CheckableListItemModel _isEventsSentToUser;
		private readonly CheckableListItemModel _isAnswersForSMSCommands;
		private readonly SliderListItemModel _maxQuantity;
		/// <summary>
		/// Built by NewCounterReset, so the hour presets and the custom minute range are the same
		/// wherever that factory is used.
		/// </summary>
		private readonly ComboBoxTimeItemModel _counterReset;

		/// <summary>
		/// Every event combo box built by GetSmsEventsGroups; after the tree is built, each one has
		/// its parent's summary refreshed.
		/// </summary>
		private readonly List<ComboBoxListItemModel> _comboBoxesWithActions;

		private readonly IMemoryMapService _memoryMapService;
		private readonly IDataContext _context;
		private readonly MonitoringHelper _monitoringHelper;
		#endregion

		#region Public Fields
		/// <summary>
		/// Set to true after each successful add; no code in this class sets it back to false.
		/// </summary>
		public bool AddedItem { get; set; }

		/// <summary>
		/// Set to true after each removal; no code in this class resets it.
		/// </summary>
		public bool RemovedItem { get; set; }

		public int SavedIndex { get; set; }

		public bool IsMultiList { get; set; }

		public int AddedEventSpecialIndex { get; }

		/// <summary>
		/// Double.NaN when the restriction kind is FromSelectedNumbers and 0 for every other kind.
		/// This property and IsAuthorizedPhoneNumbers are re-raised by the restriction combo's
		/// change action installed in AddActions.
		/// </summary>
		public double AuthorizedListHeight => _restrictionKind.SelectedItem is RestrictionKind.FromSelectedNumbers ? Double.NaN : 0;
		public bool IsAuthorizedPhoneNumbers => _restrictionKind.SelectedItem is RestrictionKind.FromSelectedNumbers;
		#endregion

		#region Public Properties
		/// <summary>
		/// Each header shows used entries over device capacity. For example, 3 forwardings on a
		/// device with room for 8 gives the header text followed by "3/8". The CollectionChanged
		/// handlers in InitializeCollections re-raise these headers.
		/// </summary>
		public string SmsForwardHeaderText => $"{Resource.SmsForwarding}  {SmsForwards.Count}/{_context.ObservableDevice.Counts.SmsForwards}";
		public string SmsNotificationsHeaderText => $"{Resource.SmsNotifications}  {SmsNotifications.Count}/{_context.ObservableDevice.Counts.SmsNotifications}";
		public string AuthorizedPhoneNumbersHeaderText => $"{Resource.AcceptSMSCommandsFromNumbersBelow}  {AuthorizedPhoneNumbers.Count}/{_context.ObservableDevice.Counts.AuthorizedSmsPhoneNumbers}";
		public string SmsMessagesCustomHeaderText => $"{Resource.CustomSmsMessages}  {SmsMessagesCustom.Count}/{_context.ObservableDevice.Counts.SmsMessagesTotal}";
		/// <summary>
		/// The event group tree of the observable device; both the combo tree and the SmsNumber and
		/// SmsTextIndex values written in SynchronizeEvents come from it.
		/// </summary>
		public MonitoringEventGroupsModel AllEventGroups => _context.ObservableDevice.MonitoringEventGroups;

		public int SynchronizeOrder => 1;
		#endregion
	
		#region Constructors
		/// <summary>
		/// Builds every option item once and places it in its group. The lists and the event combo
		/// tree are filled later, each time a NewConfigurationMessage reaches Initialize.
		/// </summary>
		public SmsSettingsViewModel(IMemoryMapService memoryMapService, IDataContext context)
		{
			_memoryMapService = memoryMapService;
			_context = context;
			_monitoringHelper = new MonitoringHelper(_context.ObservableDevice);
			_comboBoxesWithActions = new List<ComboBoxListItemModel>();
			Title = Resource.SmsSettings;

			OptionsGroup = new GroupListItemModel { Text = Resource.SmsSettings };
			SmsEventsGroup = new GroupListItemModel { Text = Resource.CustomSmsMessages };
			ValidityPeriodGroup = new GroupListItemModel { Text = Resource.ValidityPeriodOfOutgoingSmsMessages };
			LimitsGroup = new GroupListItemModel { Text = Resource.Limits };

			_isCallBeforeSendingSms = new CheckableListItemModel { Text = Resource.CallBeforeSendingSms };
			_isRemoveUnsentSms = new CheckableListItemModel { Text = Resource.RemoveUnsentSmsMessagesOnPartitionDisarming };
			_restrictionKind = new ComboBoxListItemModel
			{
				Text = Resource.AcceptSMSCommands,
				ComboBoxItems = Enum.GetValues(typeof(RestrictionKind)).Cast<object>().ToList()
			};
			// One boxed list of SmsPeriodType values is shared by all four period combos; none of
			// them changes its items.
			var periods = Enum.GetValues(typeof(SmsPeriodType)).Cast<object>().ToList();
			_testsSentToServerPeriodically = new ComboBoxListItemModel { Text = Resource.TestsSentToServerPeriodically, ComboBoxItems = periods };
			_eventsSentToServerPeriod = new ComboBoxListItemModel { Text = Resource.EventsSentToServer, ComboBoxItems = periods };
			_eventsSentToUserPeriod = new ComboBoxListItemModel { Text = Resource.EventsSentToUser, ComboBoxItems = periods };
			_answersForSMSCommandsPeriod = new ComboBoxListItemModel { Text = Resource.AnswersForSMSCommands, ComboBoxItems = periods };

			_isLimits = new CheckableListItemModel { Text = Resource.Active };
			// A stored maximum of 0 is below this minimum of 1, which is why Initialize maps 0 to
			// the default.
			_maxQuantity = new SliderListItemModel { Text = Resource.MaximumQuantity, Min = 1, Max = 100 };
			_counterReset = NewCounterReset();
			_isCyclicTestsSendToServer = new CheckableListItemModel { Text = Resource.TestsSentToServerPeriodically };
			_isEventsSentToServer = new CheckableListItemModel { Text = Resource.EventsSentToServer };
			_isEventsSentToUser = new CheckableListItemModel { Text = Resource.EventsSentToUser };
			_isAnswersForSMSCommands = new CheckableListItemModel { Text = Resource.AnswersForSMSCommands };

			// The group trees have to exist before a configuration arrives, because Initialize
			// only sets values on the items already placed in them.
			InitializeGroups();
			// Initialize runs again for every new configuration, rebuilding all lists from
			// scratch.
			_subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
			_subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
		}

		/// <summary>The SMS counter reset choice, in hours or custom minutes (the panel and transmitter SMS pages).</summary>
		internal static ComboBoxTimeItemModel NewCounterReset()
		{
			// Custom values are whole minutes from 1 to 65535, because CustomValueType is MIN.
			// UpdateContext converts the chosen minutes to the stored unit.
			return new ComboBoxTimeItemModel
			{
				Text = Resource.CounterReset,
				ComboBoxItems = new List<object>
				{
					TimeElement.HOUR_1,
					TimeElement.HOUR_2,
					TimeElement.HOUR_3,
					TimeElement.HOUR_6,
					TimeElement.HOUR_12,
					TimeElement.HOUR_24,
					TimeElement.CUSTOM
				},
				CustomValueSelector = new NumericListItemModel
				{
					Text = Resource.CounterReset,
					Min = 1,
					Max = ushort.MaxValue,
					Sufix = Resource.UnitMinuteSufix
				},
				CustomValueType = TimeValue.TimeType.MIN
			};
		}

		/// <summary>
		/// Replaces the four lists with new instances on each configuration load, so no item
		/// survives a reload. The setter raises a change for the new instance, and each handler
		/// re-raises the list and its header on every later add or remove, so counts such as 2/8
		/// stay current.
		/// </summary>
		private void InitializeCollections()
		{
			SmsForwards = new ObservableCollection<SmsForwardModel>();
			SmsForwards.CollectionChanged += new NotifyCollectionChangedEventHandler((sender, args) =>
			{
				RaisePropertyChanged(() => SmsForwards);
				RaisePropertyChanged(() => SmsForwardHeaderText);
			});

			AuthorizedPhoneNumbers = new ObservableCollection<AuthorizedPhoneNumberModel>();
			AuthorizedPhoneNumbers.CollectionChanged += new NotifyCollectionChangedEventHandler((sender, args) =>
			{
				RaisePropertyChanged(() => AuthorizedPhoneNumbers);
				RaisePropertyChanged(() => AuthorizedPhoneNumbersHeaderText);
			});

			SmsNotifications = new ObservableCollection<SmsNotificationModel>();
			SmsNotifications.CollectionChanged += new NotifyCollectionChangedEventHandler((sender, args) =>
			{
				RaisePropertyChanged(() => SmsNotifications);
				RaisePropertyChanged(() => SmsNotificationsHeaderText);
			});

			SmsMessagesCustom = new ObservableCollection<SmsCustomMessageModel>();
			SmsMessagesCustom.CollectionChanged += new NotifyCollectionChangedEventHandler((sender, args) =>
			{
				RaisePropertyChanged(() => SmsMessagesCustom);
				RaisePropertyChanged(() => SmsMessagesCustomHeaderText);
			});

			// Empties the event combo tree; InitializeSmsCustomMessages rebuilds it for the new
			// configuration.
			SmsEventsGroup.Items?.Clear();
		}
		#endregion

		#region Private Methods
		/// <summary>
		/// Matching is a case-insensitive substring test on "header -&gt; item" text. A query that
		/// matches part of a list header therefore matches every row of that list. The result group
		/// is added to the message even when it holds no matches.
		/// </summary>
		private void Search(SearchMessage message)
		{
			var searchedElementsGroup = new SearchedElementsGroup
			{
				Header = Title
			};

			//OptionsGroup
			SearchAssistant.AddGroup(this, OptionsGroup, searchedElementsGroup, message.SearchText);

			//ValidityPeriodGroup
			SearchAssistant.AddGroup(this, ValidityPeriodGroup, searchedElementsGroup, message.SearchText);

			//LimitsGroup
			SearchAssistant.AddGroup(this, LimitsGroup, searchedElementsGroup, message.SearchText);

			//SmsEventsGroup
			SearchAssistant.AddGroup(this, SmsEventsGroup, searchedElementsGroup, message.SearchText);

			//SmsForwards
			foreach (var smsForward in SmsForwards)
			{
				// The header includes the live count, so the compared text changes as rows are
				// added or removed.
				var currentSearchedElement = $"{SmsForwardHeaderText} -> {smsForward.ToSearchString()}";

				if (currentSearchedElement.ToLower().Contains(message.SearchText.ToLower()))
				{
					searchedElementsGroup.SearchedElements.Add(new SearchedElement
					{
						Item = smsForward,
						Message = currentSearchedElement,
						ViewModel = this
					});
				}
			}

			//SmsNotifications
			foreach (var smsNotification in SmsNotifications)
			{
				var currentSearchedElement = $"{SmsNotificationsHeaderText} -> {smsNotification.ToSearchString()}";

				if (currentSearchedElement.ToLower().Contains(message.SearchText.ToLower()))
				{
					searchedElementsGroup.SearchedElements.Add(new SearchedElement
					{
						Item = smsNotification,
						Message = currentSearchedElement,
						ViewModel = this
					});
				}
			}

			//SmsMessagesCustom
			foreach (var smsMessage in SmsMessagesCustom)
			{
				var currentSearchedElement = $"{SmsMessagesCustomHeaderText} -> {smsMessage.ToSearchString()}";

				if (currentSearchedElement.ToLower().Contains(message.SearchText.ToLower()))
				{
					searchedElementsGroup.SearchedElements.Add(new SearchedElement
					{
						Item = smsMessage,
						Message = currentSearchedElement,
						ViewModel = this
					});
				}
			}

			//AuthorizedPhoneNumbers
			if (IsAuthorizedPhoneNumbers)
			{
				// Authorized numbers are searched only when the restriction kind is
				// FromSelectedNumbers, the only kind for which AuthorizedListHeight is not 0.
				foreach (var phoneNumber in AuthorizedPhoneNumbers)
				{
					var currentSearchedElement = $"{AuthorizedPhoneNumbersHeaderText} -> {phoneNumber.ToSearchString()}";

					if (currentSearchedElement.ToLower().Contains(message.SearchText.ToLower()))
					{
						searchedElementsGroup.SearchedElements.Add(new SearchedElement
						{
							Item = phoneNumber,
							Message = currentSearchedElement,
							ViewModel = this
						});
					}
				}
			}

			message.SearchElementsGroups.Add(searchedElementsGroup);
		}

		public void ChangeSelectedItem(BaseViewModel viewModel)
		{
		}

		public async void AddSmsMessageCustomCommand()
		{
			// Refuses with an alert once the list holds as many texts as the device has message
			// slots; the dialog is not opened.
			if (SmsMessagesCustom.Count >= _context.ObservableDevice.Counts.SmsMessagesTotal)
			{
				_messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.AllSmsMessagesCustomAreOccupied)));
				return;
			}
			var addSmsMessageCustomDialogViewModel = Mvx.IoCProvider.IoCConstruct<AddSmsMessageCustomDialogViewModel>();
			addSmsMessageCustomDialogViewModel.Title = Resource.AddSmsCustomMessage;
			var result = await _navigationService.Navigate(addSmsMessageCustomDialogViewModel);
			// A null result means the dialog was cancelled, and nothing changes.
			if (result == null)
			{
				return;
			}

			SmsMessagesCustom.Add(result);
			AddedItem = true;
			// Selecting the new last row also clears the selections in the other three lists.
			SelectedIndexSmsMessage = SmsMessagesCustom.Count - 1;
			// Appends the new text to every event combo box at position Count, after None at
			// position 0, while the existing choices keep their indexes.
			UpdateComboBoxItems();
		}

		public async void EditSmsMessageCustomCommand(object element)
		{
			if (!(element is SmsCustomMessageModel item))
			{
				return;
			}

			// The dialog receives the list's own instance as its navigation parameter.
			var editingItemIndex = SmsMessagesCustom.IndexOf(item);
			var addSmsMessageCustomDialogViewModel = Mvx.IoCProvider.IoCConstruct<AddSmsMessageCustomDialogViewModel>();
			addSmsMessageCustomDialogViewModel.Title = Resource.EditSmsCustomMessage;
			var result = await _navigationService.Navigate(addSmsMessageCustomDialogViewModel, SmsMessagesCustom[editingItemIndex]);
			if (result == null)
			{
				return;
			}

			// The existing item is updated in place, so its position stays the same, and so does
			// the combo index that events refer to. UpdateComboBoxItems then puts the new text
			// into every combo box at the same index.
			SmsMessagesCustom[editingItemIndex].Message = result.Message;
			UpdateComboBoxItems();
		}

		public async void RemoveSmsMessageCustomCommand(object elements)
		{
			// Throws if elements is not enumerable or holds anything other than
			// SmsCustomMessageModel.
			var modelsCollection = ((IEnumerable)elements).Cast<SmsCustomMessageModel>().ToArray();
			var removedIndexes = new List<int>();
			// An empty selection skips the dialog, but still reaches UpdateComboBoxItems with no
			// removed indexes, which only refreshes the texts.
			if (modelsCollection.Length != 0)
			{
				var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
				if (!await _navigationService.Navigate(removeItemsDialogViewModel, modelsCollection.Length))
				{
					return;
				}

				// Positions are taken before any removal and shifted by one to match combo
				// indexes, where 0 is None. For example, removing b from [a, b, c] gives [2]. A
				// combo set to c (index 3) then moves to 2, a combo set to b falls back to 0, and
				// a combo set to a stays at 1.
				removedIndexes = modelsCollection.Select(m => SmsMessagesCustom.IndexOf(m) + 1).ToList();

				foreach (var smsMessage in modelsCollection)
				{
					// One confirmation covers the whole selection, so each item is removed without
					// its own dialog, one after another.
					await RemoveSmsMessageCustomCommand(smsMessage, false);
				}
			}
			UpdateComboBoxItems(removedIndexes);
		}

		/// <summary>
		/// Returns false only when the user declines the confirmation dialog.
		/// </summary>
		public async Task<bool> RemoveSmsMessageCustomCommand(SmsCustomMessageModel smsMessage, bool showRemoveDialog = true)
		{
			if (showRemoveDialog)
			{
				var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
				if (!await _navigationService.Navigate(removeItemsDialogViewModel, 1))
				{
					return false;
				}
			}

			// The index is read before removal so that the neighbour can be reselected. With three
			// rows, removing row 2 leaves Count 2, which equals idx, so row 1 is selected.
			// Removing row 0 selects the new row 0, the former row 1.
			var idx = SmsMessagesCustom.IndexOf(smsMessage);
			SmsMessagesCustom.Remove(smsMessage);
			RemovedItem = true;

			if (SmsMessagesCustom.Count > 0)
			{
				if (SmsMessagesCustom.Count == idx) idx--;
				SelectedIndexSmsMessage = idx;
			}
			else
			{
				// An emptied list ends with no selection.
				SelectedIndexSmsMessage = -1;
			}

			return true;
		}

		public async void AddSmsForwardCommand()
		{
			// Capacity comes from the observable device counts, the same value shown after the
			// slash in the header.
			if (SmsForwards.Count >= _context.ObservableDevice.Counts.SmsForwards)
			{
				_messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.AllSmsForwardingsAreOccupied)));
				return;
			}
			var addSmsForwardDialogViewModel = Mvx.IoCProvider.IoCConstruct<AddSmsForwardDialogViewModel>();
			addSmsForwardDialogViewModel.Title = Resource.AddSmsForwarding;
			var result = await _navigationService.Navigate(addSmsForwardDialogViewModel);
			if (result == null)
			{
				return;
			}

			SmsForwards.Add(result);
			AddedItem = true;
			SelectedIndexSmsForward = SmsForwards.Count - 1;
		}

		public async void EditSmsForwardCommand(object element)
		{
			if (!(element is SmsForwardModel item))
			{
				return;
			}
			var editingItemIndex = SmsForwards.IndexOf(item);
			var addSmsForwardDialogViewModel = Mvx.IoCProvider.IoCConstruct<AddSmsForwardDialogViewModel>();
			addSmsForwardDialogViewModel.Title = Resource.EditSmsForwarding;
			// The current item is passed to the dialog, and only a non-null result is copied back.
			var result = await _navigationService.Navigate(addSmsForwardDialogViewModel, SmsForwards[editingItemIndex]);
			if (result == null)
			{
				return;
			}
			// Sender and recipient are copied into the existing item, keeping its position and any
			// selection on it.
			SmsForwards[editingItemIndex].Recipient = result.Recipient;
			SmsForwards[editingItemIndex].Sender = result.Sender;
		}

		public async void RemoveSmsForwardAsyncCommand(object elements)
		{
			// Throws if any selected element is not a SmsForwardModel.
			var modelsCollection = ((IEnumerable)elements).Cast<SmsForwardModel>().ToArray();
			if (modelsCollection.Length != 0)
			{
				var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
				// One confirmation for all selected forwardings; cancelling leaves the list
				// untouched.
				if (!await _navigationService.Navigate(removeItemsDialogViewModel, modelsCollection.Length))
				{
					return;
				}
				foreach (var smsForward in modelsCollection)
				{
					await RemoveSmsForwardCommand(smsForward, false);
				}
			}
		}

		public async Task<bool> RemoveSmsForwardCommand(SmsForwardModel smsForward, bool showRemoveDialog = true)
		{
			if (showRemoveDialog)
			{
				var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
				if (!await _navigationService.Navigate(removeItemsDialogViewModel, 1))
				{
					return false;
				}
			}

			// Same neighbour reselection as for custom messages: the next row, or the new last row
			// if the last row was removed.
			var idx = SmsForwards.IndexOf(smsForward);
			SmsForwards.Remove(smsForward);
			RemovedItem = true;

			if (SmsForwards.Count > 0)
			{
				if (SmsForwards.Count == idx) idx--;
				SelectedIndexSmsForward = idx;
			}
			else
			{
				SelectedIndexSmsForward = -1;
			}

			return true;
		}

		public async void AddAuthorizedPhoneNumberCommand()
		{
			// Capacity check against the device's number of authorized phone number slots.
			if (AuthorizedPhoneNumbers.Count >= _context.ObservableDevice.Counts.AuthorizedSmsPhoneNumbers)
			{
				_messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.AllAuthorizedNumbersAreOccupied)));
				return;
			}
			var addAuthorizedNumberDialogViewModel = Mvx.IoCProvider.IoCConstruct<AddAuthorizedNumberDialogViewModel>();
			addAuthorizedNumberDialogViewModel.Title = Resource.AddAuthorizedPhoneNumber;
			var result = await _navigationService.Navigate(addAuthorizedNumberDialogViewModel);
			if (result == null)
			{
				return;
			}

			AuthorizedPhoneNumbers.Add(result);
			AddedItem = true;
			// The new number becomes the selected row.
			SelectedIndexAuthorizedNumber = AuthorizedPhoneNumbers.Count - 1;
		}

		public async void EditAuthorizedPhoneNumberCommand(object element)
		{
			if (!(element is AuthorizedPhoneNumberModel item))
			{
				return;
			}
			var editingItemIndex = AuthorizedPhoneNumbers.IndexOf(item);
			var addAuthorizedNumberDialogViewModel = Mvx.IoCProvider.IoCConstruct<AddAuthorizedNumberDialogViewModel>();
			addAuthorizedNumberDialogViewModel.Title = Resource.EditAuthorizedPhoneNumber;
			var result = await _navigationService.Navigate(addAuthorizedNumberDialogViewModel, AuthorizedPhoneNumbers[editingItemIndex]);
			if (result == null)
			{
				return;
			}
			// Only PhoneNumber is copied into the existing item.
			AuthorizedPhoneNumbers[editingItemIndex].PhoneNumber = result.PhoneNumber;
		}

		public async void RemoveAuthorizedPhonesAsyncCommand(object elements)
		{
			var modelsCollection = ((IEnumerable)elements).Cast<AuthorizedPhoneNumberModel>().ToArray();
			if (modelsCollection.Length != 0)
			{
				var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
				// One confirmation for the whole selection, then each number is removed without
				// its own dialog.
				if (!await _navigationService.Navigate(removeItemsDialogViewModel, modelsCollection.Length))
				{
					return;
				}
				foreach (var phoneNumber in modelsCollection)
				{
					await RemoveAuthorizedPhoneNumberCommand(phoneNumber, false);
				}
			}
		}

		public async Task<bool> RemoveAuthorizedPhoneNumberCommand(AuthorizedPhoneNumberModel phoneNumber, bool showRemoveDialog = true)
		{
			if (showRemoveDialog)
			{
				var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
				if (!await _navigationService.Navigate(removeItemsDialogViewModel, 1))
				{
					return false;
				}
			}

			// Reselects the row that moved into the removed position, or the last row if the
			// removed one was last.
			var idx = AuthorizedPhoneNumbers.IndexOf(phoneNumber);
			AuthorizedPhoneNumbers.Remove(phoneNumber);
			RemovedItem = true;

			if (AuthorizedPhoneNumbers.Count > 0)
			{
				if (AuthorizedPhoneNumbers.Count == idx) idx--;
				SelectedIndexAuthorizedNumber = idx;
			}
			else
			{
				SelectedIndexAuthorizedNumber = -1;
			}

			return true;
		}

		public async void RemoveSmsNotificationsCommand(object elements)
		{
			var modelsCollection = ((IEnumerable)elements).Cast<SmsNotificationModel>().ToArray();
			if (modelsCollection.Length != 0)
			{
				var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
				// One confirmation for all selected notifications, then each is removed without
				// its own dialog.
				if (!await _navigationService.Navigate(removeItemsDialogViewModel, modelsCollection.Length))
				{
					return;
				}
				foreach (var smsNotifications in modelsCollection)
				{
					await RemoveSmsNotificationCommand(smsNotifications, false);
				}
			}
		}

		public async Task<bool> RemoveSmsNotificationCommand(SmsNotificationModel smsNotification, bool showRemoveDialog = true)
		{
			if (showRemoveDialog)
			{
				var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
				if (!await _navigationService.Navigate(removeItemsDialogViewModel, 1))
				{
					return false;
				}
			}

			// Removing a notification shifts later notifications down one position. Their
			// SmsNumber bit follows that position when SynchronizeEvents next runs.
			var idx = SmsNotifications.IndexOf(smsNotification);
			SmsNotifications.Remove(smsNotification);
			RemovedItem = true;

			if (SmsNotifications.Count > 0)
			{
				if (SmsNotifications.Count == idx) idx--;
				SelectedIndexSmsNotification = idx;
			}
			else
			{
				SelectedIndexSmsNotification = -1;
			}

			return true;
		}

		public async void AddSmsNotificationCommand()
		{
			// Capacity check against the device's number of SMS notification slots.
			if (SmsNotifications.Count >= _context.ObservableDevice.Counts.SmsNotifications)
			{
				_messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.AllSmsNotificationsAreOccupied)));
				return;
			}
			var addSmsNotificationDialogViewModel = Mvx.IoCProvider.IoCConstruct<AddSmsNotificationDialogViewModel>();
			addSmsNotificationDialogViewModel.Title = Resource.AddSmsNotification;
			var result = await _navigationService.Navigate(addSmsNotificationDialogViewModel);
			if (result == null)
			{
				return;
			}

			SmsNotifications.Add(result);
			AddedItem = true;
			SelectedIndexSmsNotification = SmsNotifications.Count - 1;
		}

		public async void EditSmsNotificationCommand(object element)
		{
			if (!(element is SmsNotificationModel item))
			{
				return;
			}
			var editingItemIndex = SmsNotifications.IndexOf(item);
			var addSmsNotificationDialogViewModel = Mvx.IoCProvider.IoCConstruct<AddSmsNotificationDialogViewModel>();
			addSmsNotificationDialogViewModel.Title = Resource.EditSmsNotification;
			// The current item is handed to the dialog through InitWith rather than as a
			// navigation parameter.
			addSmsNotificationDialogViewModel.InitWith(SmsNotifications[editingItemIndex]);
			var result = await _navigationService.Navigate(addSmsNotificationDialogViewModel);
			if (result == null)
			{
				return;
			}
			// Both the per-event selection and the number are copied into the existing item, so
			// its position, and with it its SmsNumber bit, stays the same.
			SmsNotifications[editingItemIndex].EventsState = result.EventsState;
			SmsNotifications[editingItemIndex].PhoneNumber = result.PhoneNumber;
		}

		/// <summary>
		/// _isLimits is both the single entry of LimitsGroup and the parent of the limit settings,
		/// whose visibility AddActions ties to its check state.
		/// </summary>
		private void InitializeGroups()
		{
			OptionsGroup.Items = new List<ListItemModel>
			{
				_isCallBeforeSendingSms,
				_isRemoveUnsentSms,
				_restrictionKind
			};

			ValidityPeriodGroup.Items = new List<ListItemModel>
			{
				_testsSentToServerPeriodically,
				_eventsSentToServerPeriod,
				_eventsSentToUserPeriod,
				_answersForSMSCommandsPeriod
			};

			_isLimits.Items = new List<ListItemModel>
			{
				_maxQuantity,
				_counterReset,
				_isCyclicTestsSendToServer,
				_isEventsSentToServer,
				_isEventsSentToUser,
				_isAnswersForSMSCommands
			};

			LimitsGroup.Items = new List<ListItemModel>
			{
				_isLimits
			};
		}

		private void AddActions()
		{
			// The actions are assigned rather than added with +=, so calling AddActions on every
			// configuration load replaces them instead of stacking handlers.
			_isLimits.ChangeStateAction = () =>
			{
				_isCyclicTestsSendToServer.IsVisible = _isLimits.Checked;
				_isEventsSentToServer.IsVisible = _isLimits.Checked;
				_isEventsSentToUser.IsVisible = _isLimits.Checked;
				_isAnswersForSMSCommands.IsVisible = _isLimits.Checked;
				_maxQuantity.IsVisible = _isLimits.Checked;
				_counterReset.IsVisible = _isLimits.Checked;
			};

			_restrictionKind.ChangeStateAction = () =>
			{
				// Switching the restriction kind shows or hides the authorized number list through
				// these two properties.
				RaisePropertyChanged(() => AuthorizedListHeight);
				RaisePropertyChanged(() => IsAuthorizedPhoneNumbers);
			};
		}

		private void Initialize(NewConfigurationMessage message)
		{
			// Values come from the current context's configuration, while list capacities mostly
			// come from the observable device counts.
			var config = _context.CurrentContext.Config;
			IsInstallerMode = _context.CurrentContext.AuthorizationType == AuthorizationType.Installer;

			var maxQuantityParam = _memoryMapService.GetParam<CpxSmsLimitsMaxQuantity>(config);
			// A stored 0 is shown as the default value, since 0 is below the slider's minimum of
			// 1.
			_maxQuantity.Value = maxQuantityParam.Value == 0
				? CpxSmsLimitsMaxQuantity.Default
				: maxQuantityParam.Value;

			// The stored reset period is converted to minutes. A period of 0 is read as limits
			// being switched off, and the default is loaded only so that the combo box has a value
			// to show.
			var counterResetValue = Converters.TenMilisecondsToMinutes(_memoryMapService.GetParam<CpxSmsLimitsCounterReset>(config).Value);

			_isLimits.Checked = counterResetValue > 0;
			if (counterResetValue == 0)
			{
				counterResetValue = Converters.TenMilisecondsToMinutes(CpxSmsLimitsCounterReset.Default);
			}

			_counterReset.LoadValueFrom(counterResetValue, true);

			AddActions();

			var cpxGlobalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);

			_isCyclicTestsSendToServer.Checked = cpxGlobalOptions.IsCyclicTestsSendToServer;
			_isEventsSentToServer.Checked = cpxGlobalOptions.IsEventsSentToServer;
			_isEventsSentToUser.Checked = cpxGlobalOptions.IsEventsSentToUser;
			_isAnswersForSMSCommands.Checked = cpxGlobalOptions.IsCommandAnswers;
			_isRemoveUnsentSms.Checked = cpxGlobalOptions.FlushSmsFifoOnDisarm;

			// Only ClipEnabled of this parameter is shown here; UpdateContext writes it back after
			// reading the parameter again.
			var reaction = _memoryMapService.GetParam<CpxUsersSmsSmartPhone>(config);
			_isCallBeforeSendingSms.Checked = reaction.ClipEnabled;

			var testSentToServerPeriod = Converters.ToUInt(_memoryMapService.GetParam<CpxSmsPeriodCyclicTestsSendToServer>(config).Value);
			// Picks the SmsPeriodType whose numeric value equals the stored one. With no match,
			// SelectedItem becomes null, and UpdateContext then leaves that parameter unwritten.
			_testsSentToServerPeriodically.SelectedItem = _testsSentToServerPeriodically.ComboBoxItems.FirstOrDefault(e => (uint)(SmsPeriodType) e == testSentToServerPeriod);

			var eventsSentToServerPeriod = Converters.ToUInt(_memoryMapService.GetParam<CpxSmsPeriodEventsSentToServer>(config).Value);
			_eventsSentToServerPeriod.SelectedItem = _eventsSentToServerPeriod.ComboBoxItems.FirstOrDefault(e => (uint)(SmsPeriodType)e == eventsSentToServerPeriod);

			var eventsSentToUserPeriod = Converters.ToUInt(_memoryMapService.GetParam<CpxSmsPeriodEventsSentToUser>(config).Value);
			_eventsSentToUserPeriod.SelectedItem = _eventsSentToUserPeriod.ComboBoxItems.FirstOrDefault(e => (uint)(SmsPeriodType)e == eventsSentToUserPeriod);

			var commandAnswersPeriod = Converters.ToUInt(_memoryMapService.GetParam<CpxSmsPeriodCommandAnswers>(config).Value);
			_answersForSMSCommandsPeriod.SelectedItem = _answersForSMSCommandsPeriod.ComboBoxItems.FirstOrDefault(e => (uint)(SmsPeriodType)e == commandAnswersPeriod);

			// The lists must be recreated before the loaders add to them; each loader also clears
			// its list or fills an empty one.
			InitializeCollections();
			InitializeSmsForward(message);
			InitializePhoneNumbers(message);
			InitializeSmsCustomMessages(message);
			InitializeSmsNotifications(message);
		}

		private void InitializeSmsForward(NewConfigurationMessage message)
		{
			var config = _context.CurrentContext.Config;
			SmsForwards.Clear();

			for (var i = 0; i < _context.CurrentContext.Counts.SmsForwards; i++)
			{
				var sender = _memoryMapService.GetParam<CpxSmsForwardSender>(config, i).Value;
				var recipient = _memoryMapService.GetParam<CpxSmsForwardRecipient>(config, i).Value;

				// Slots with an empty recipient are skipped, so the list is packed. For example,
				// slots [f0, empty, f2] load as two entries, which PrepareSmsForward later writes
				// to slots 0 and 1, blanking slot 2.
				if (recipient != string.Empty)
				{
					SmsForwards.Add(new SmsForwardModel
					{
						Recipient = recipient,
						Sender = sender
					});
				}
			}
		}

		private void InitializePhoneNumbers(NewConfigurationMessage message)
		{
			var config = _context.CurrentContext.Config;
			AuthorizedPhoneNumbers.Clear();

			// FromAnyone is the kind left in place when every slot is "B" or empty.
			_restrictionKind.SelectedItem = _restrictionKind.ComboBoxItems.Cast<RestrictionKind>().Single(e => e is RestrictionKind.FromAnyone);

			for (var i = 0; i < _context.ObservableDevice.Counts.AuthorizedSmsPhoneNumbers; i++)
			{
				var value = _memoryMapService.GetParam<CpxAuthorizedSmsPhoneNumbers>(config, i).Value;
				// The slot values decide the restriction kind. "B" and empty slots are skipped.
				// "A" in any slot selects DoNotAccept and stops reading, keeping any numbers
				// already added. Any other value is a number and selects FromSelectedNumbers.
				switch (value)
				{
					case "B":
						continue;
					case "":
						continue;
					case "A":
						_restrictionKind.SelectedItem = _restrictionKind.ComboBoxItems.Cast<RestrictionKind>().Single(e => e is RestrictionKind.DoNotAccept);
						return;
					default:
						_restrictionKind.SelectedItem = _restrictionKind.ComboBoxItems.Cast<RestrictionKind>().Single(e => e is RestrictionKind.FromSelectedNumbers);
						AuthorizedPhoneNumbers.Add(new AuthorizedPhoneNumberModel
						{
							PhoneNumber = value
						});
						break;
				}
			}
		}

		private void InitializeSmsNotifications(NewConfigurationMessage message)
		{
			var config = _context.CurrentContext.Config;
			SmsNotifications.Clear();

			for (var i = 0; i < _context.ObservableDevice.Counts.SmsNotifications; i++)
			{
				var value = _memoryMapService.GetParam<CpxSmsPhoneNumber>(config, i).Value;
				// Empty slots are skipped, so list positions can differ from slot numbers until
				// the next save packs them.
				if (string.IsNullOrEmpty(value))
				{
					continue;
				}

				// Keyed by device event id, so an event reached through several groups keeps the
				// value from the last one visited.
				var eventsState = new DeviceEventsSelectionList();
				for (var j = 0; j < AllEventGroups.Count; j++)
				{
					var monitoringEventGroup = AllEventGroups.ElementAt(j);
					foreach (var monitoringEvent in GetMonitoringEvents(monitoringEventGroup))
					{
						if (monitoringEvent.IsSmsNotificationEvent)
						{
							// Bit i of the event's SmsNumber marks slot i; for example, SmsNumber
							// 5 (binary 101) selects the event for slots 0 and 2. The bit is taken
							// from the slot number here, while SynchronizeEvents writes bits by
							// list position. With slots [p, empty, q], q is read from bit 2 and,
							// once saved packed, is written to slot 1 with bit 1.
							var hasSelected = (monitoringEvent.SmsNumber & 1 << i) > 0;
							if (eventsState.ContainsKey(monitoringEvent.DeviceEvent.Id))
							{
								eventsState[monitoringEvent.DeviceEvent.Id] = hasSelected;
							}
							else
							{
								eventsState.Add(monitoringEvent.DeviceEvent.Id, hasSelected);
							}
						}
					}
				}

				SmsNotifications.Add(new SmsNotificationModel
				{
					PhoneNumber = value,
					EventsState = eventsState
				});
			}
		}

		private void InitializeSmsCustomMessages(NewConfigurationMessage message)
		{
			// Rebuilds the event combo tree before texts are loaded; every combo box starts with
			// None as its only item.
			SmsEventsGroup.Items = GetSmsEventsGroups().Cast<ListItemModel>().ToList();

			// idx is the last slot already represented in the list. Empty slots before a non-empty
			// one are kept as empty entries, so each text stays at its slot number and the combo
			// indexes stored in events still match. For example, slots [empty, x, empty, empty, y,
			// empty] load as [empty, x, empty, empty, y], and the trailing empty slot is dropped.
			var idx = -1;
			for (var i = 0; i < _context.ObservableDevice.Counts.SmsMessagesTotal; i++)
			{
				var cpxSmsMessageValue = _memoryMapService.GetParam<CpxSmsMessage>(_context.CurrentContext.Config, i);
				if (string.IsNullOrEmpty(cpxSmsMessageValue.Value))
				{
					continue;
				}

				idx++;
				// Ends with idx equal to i, so the real text that follows lands at position i.
				for (; idx < i; idx++)
				{
					SmsMessagesCustom.Add(new SmsCustomMessageModel
					{
						Message = string.Empty
					});
				}

				SmsMessagesCustom.Add(new SmsCustomMessageModel
				{
					Message = cpxSmsMessageValue.Value
				});
			}

			// Fills every combo box with None followed by the loaded texts; nothing is selected
			// yet, so each starts at index 0.
			UpdateComboBoxItems();

			var monitoringEventsDictionary = new Dictionary<MonitoringEventBase, CpxMonitoringEventModel>();
			foreach (var monitoringEventGroup in AllEventGroups)
			{
				foreach (var monitoringEvent in GetMonitoringEvents(monitoringEventGroup))
				{
					// Dictionary.Add throws on a duplicate key, so each device event must appear
					// only once across all event groups.
					monitoringEventsDictionary.Add(monitoringEvent.DeviceEvent, monitoringEvent);
				}
			}

			var groups = SmsEventsGroup.Items.OfType<GroupExpanderListItemModel>();
			foreach (var group in groups)
			{
				var comboBoxes = GetComboBoxes(group);
				foreach (var comboBox in comboBoxes)
				{
					// Only the first event a combo box carries sets its selection; in auto-number
					// mode a trouble combo box also carries the matching restore event.
					var eventBase = (comboBox.ExtraData as IEnumerable<MonitoringEventBase>).FirstOrDefault();
					var value = monitoringEventsDictionary[eventBase].SmsTextIndex;
					// SmsTextIndex is already a combo index, where 0 is None and k+1 is text k. A
					// value past the end of the list falls back to None.
					comboBox.SelectedItem = value < comboBox.ComboBoxItems.Count
						? comboBox.ComboBoxItems[value]
						: comboBox.ComboBoxItems.First();
				}
			}
		}

		/// <summary>
		/// Writes entries packed from slot 0, then blanks every remaining slot up to the device
		/// capacity, so removed entries do not stay behind in the configuration.
		/// </summary>
		private void PrepareSmsForward(IDevice device)
		{
			var config = device.Config;
			int i = 0;
			for (; i < SmsForwards.Count; i++)
			{
				var smsForward = SmsForwards.ElementAt(i);
				_memoryMapService.SetParam<CpxSmsForwardSender>(config, smsForward.Sender, i);
				_memoryMapService.SetParam<CpxSmsForwardRecipient>(config, smsForward.Recipient, i);
			}

			for (; i < device.Counts.SmsForwards; i++)
			{
				_memoryMapService.SetParam<CpxSmsForwardSender>(config, string.Empty, i);
				_memoryMapService.SetParam<CpxSmsForwardRecipient>(config, string.Empty, i);
			}
		}

		private void PrepareSmsNotifications(IDevice device)
		{
			var config = device.Config;

			var index = 0;
			foreach (var smsNotification in SmsNotifications)
			{
				// List order becomes slot order, which matches the bit positions SynchronizeEvents
				// assigns from the same list.
				_memoryMapService.SetParam<CpxSmsPhoneNumber>(config, smsNotification.PhoneNumber, index);
				++index;
			}

			for (; index < _context.ObservableDevice.Counts.SmsNotifications; ++index)
			{
				_memoryMapService.SetParam<CpxSmsPhoneNumber>(config, string.Empty, index);
			}
		}

		private void PreparePhoneNumbers(IDevice device)
		{
			var config = device.Config;

			var restrictionKind = _restrictionKind.SelectedItem;

			// A null selection writes nothing, leaving the authorized number slots as they were.
			if (restrictionKind is RestrictionKind)
			{
				switch ((RestrictionKind) restrictionKind)
				{
					case RestrictionKind.FromAnyone:
						// Accepting from anyone is stored as all slots empty, which
						// InitializePhoneNumbers reads back as FromAnyone.
						for (var i = 0; i < _context.CurrentContext.Counts.AuthorizedSmsPhoneNumbers; i++)
						{
							_memoryMapService.SetParam<CpxAuthorizedSmsPhoneNumbers>(config, string.Empty, i);
						}

						break;
					case RestrictionKind.FromSelectedNumbers:
						var i1 = 0;
						// Numbers are written packed from slot 0, and every later slot is filled
						// with "B", which loading skips.
						for (; i1 < AuthorizedPhoneNumbers.Count; i1++)
						{
							var phoneNumber = AuthorizedPhoneNumbers.ElementAt(i1);
							_memoryMapService.SetParam<CpxAuthorizedSmsPhoneNumbers>(config, phoneNumber.PhoneNumber, i1);
						}

						for (; i1 < _context.CurrentContext.Counts.AuthorizedSmsPhoneNumbers; i1++)
						{
							_memoryMapService.SetParam<CpxAuthorizedSmsPhoneNumbers>(config, "B", i1);
						}

						break;
					case RestrictionKind.DoNotAccept:
						// "A" in slot 0 is what InitializePhoneNumbers reads as DoNotAccept; every
						// other slot gets "B".
						_memoryMapService.SetParam<CpxAuthorizedSmsPhoneNumbers>(config, "A", 0);

						for (var i2 = 1; i2 < _context.CurrentContext.Counts.AuthorizedSmsPhoneNumbers; i2++)
						{
							_memoryMapService.SetParam<CpxAuthorizedSmsPhoneNumbers>(config, "B", i2);
						}

						break;
				}
			}
		}

		private void PrepareSmsMessagesCustom(IDevice device)
		{
			var config = device.Config;
			var i = 0;
			foreach (var smsMessage in SmsMessagesCustom)
			{
				_memoryMapService.SetParam<CpxSmsMessage>(config, smsMessage.Message, i);
				i++;
			}

			// Slots past the last text are blanked. Gaps kept as empty entries are written as
			// empty strings, so positions match the combo indexes used by events.
			for (; i < _context.ObservableDevice.Counts.SmsMessagesTotal; i++)
			{
				_memoryMapService.SetParam<CpxSmsMessage>(config, string.Empty, i);
			}
		}

		/// <summary>
		/// Rebuilds the SMS fields of every monitoring event from the page state. The combo texts
		/// are refreshed first, then all events are cleared, then each SMS notification event gets
		/// its text index and notification bits.
		/// </summary>
		public void SynchronizeEvents()
		{
			UpdateComboBoxItems();
			var items = new List<CpxMonitoringEventModel>();
			foreach (var monitoringEventGroup in AllEventGroups)
			{
				// Clearing every event first, including events that are not SMS events, means an
				// event with no combo box and no selecting notification ends with SmsNumber 0 and
				// SmsTextIndex 0.
				ClearMonitoringEventGroup(monitoringEventGroup);

				items.AddRange(GetMonitoringEvents(monitoringEventGroup));
			}

			var eventsDictionary = GetEventsDictionary();
			foreach (var monitoringEvent in items)
			{
				if (monitoringEvent.IsSmsNotificationEvent)
				{
					byte smsTextIndex = 0;
					var deviceEvent = monitoringEvent.DeviceEvent;
					// Only the first combo box that carries the event counts. Its SelectedIndex is
					// the text position plus 1, with 0 meaning None. In auto-number mode a trouble
					// combo box also carries its restore event, so both events get the same index.
					if (eventsDictionary.ContainsKey(deviceEvent))
					{
						var comboBoxes = eventsDictionary[deviceEvent];
						smsTextIndex = (byte) (comboBoxes?[0].SelectedIndex ?? 0);
					}

					monitoringEvent.SmsTextIndex = smsTextIndex;
					for (var i = 0; i < SmsNotifications.Count; ++i)
					{
						if (SmsNotifications[i].EventsState.Selected(deviceEvent))
						{
							// Position i in SmsNotifications sets bit i, matching the packed order
							// in which PrepareSmsNotifications writes the numbers. The mask is a
							// ushort, so it has room for positions 0 to 15. For example, an event
							// selected by notifications 0 and 2 gets SmsNumber 5.
							monitoringEvent.SmsNumber |= (ushort) (1 << i);
						}
					}
				}
			}
		}

		/// <summary>
		/// Maps each device event to every combo box whose ExtraData carries it, in tree order. A
		/// subgroup combo box in auto-number mode maps all of that subgroup's events to itself.
		/// </summary>
		private Dictionary<MonitoringEventBase, List<ComboBoxListItemModel>> GetEventsDictionary()
		{
			var eventsDictionary = new Dictionary<MonitoringEventBase, List<ComboBoxListItemModel>>();
			var groups = SmsEventsGroup.Items.OfType<GroupExpanderListItemModel>();
			foreach (var group in groups)
			{
				var comboBoxes = GetComboBoxes(group);
				foreach (var comboBox in comboBoxes)
				{
					if (comboBox.ExtraData is IEnumerable<MonitoringEventBase> eventsBase)
					{
						foreach (var eventBase in eventsBase)
						{
							if (!eventsDictionary.ContainsKey(eventBase))
							{
								eventsDictionary[eventBase] = new List<ComboBoxListItemModel>{comboBox};
							}
							else
							{
								eventsDictionary[eventBase].Add(comboBox);
							}
						}
					}
				}
			}

			return eventsDictionary;
		}

		/// <summary>
		/// Recurses into subgroups, so every nested event is reset too.
		/// </summary>
		private void ClearMonitoringEventGroup(MonitoringEventGroupModel monitoringEventGroup)
		{
			foreach (var modelBase in monitoringEventGroup.MonitoringEvents)
			{
				if (modelBase is CpxMonitoringEventModel model)
				{
					model.SmsNumber = 0;
					model.SmsTextIndex = 0;
					model.IsUserSms = false;
				}
			}

			foreach (var subGroup in monitoringEventGroup.SubGroups)
			{
				ClearMonitoringEventGroup(subGroup);
			}
		}

		public void UpdateContext(IDevice device, bool validates = true)
		{
			var config = device.Config;

			// Composite parameters are read, changed and written back, so their fields not handled
			// by this page keep the values already in the configuration.
			var cpxGlobalOptions = _memoryMapService.GetParam<CpxGlobalOptions>(config);
			cpxGlobalOptions.IsCyclicTestsSendToServer = _isCyclicTestsSendToServer.Checked;
			cpxGlobalOptions.IsEventsSentToServer = _isEventsSentToServer.Checked;
			cpxGlobalOptions.IsEventsSentToUser = _isEventsSentToUser.Checked;
			cpxGlobalOptions.IsCommandAnswers = _isAnswersForSMSCommands.Checked;
			cpxGlobalOptions.FlushSmsFifoOnDisarm = _isRemoveUnsentSms.Checked;
			_memoryMapService.SetParam(config, cpxGlobalOptions);

			var reaction = _memoryMapService.GetParam<CpxUsersSmsSmartPhone>(config);
			reaction.ClipEnabled = _isCallBeforeSendingSms.Checked;
			_memoryMapService.SetParam(config, reaction);

			// A period combo box with no selection leaves its parameter unwritten. Otherwise the
			// enum value is stored as decimal text.
			if (_testsSentToServerPeriodically.SelectedItem != null)
				_memoryMapService.SetParam<CpxSmsPeriodCyclicTestsSendToServer>(config, ((int)_testsSentToServerPeriodically.SelectedItem).ToString());
			if (_eventsSentToServerPeriod.SelectedItem != null)
				_memoryMapService.SetParam<CpxSmsPeriodEventsSentToServer>(config, ((int)_eventsSentToServerPeriod.SelectedItem).ToString());
			if (_eventsSentToUserPeriod.SelectedItem != null)
				_memoryMapService.SetParam<CpxSmsPeriodEventsSentToUser>(config, ((int)_eventsSentToUserPeriod.SelectedItem).ToString());
			if (_answersForSMSCommandsPeriod.SelectedItem != null)
				_memoryMapService.SetParam<CpxSmsPeriodCommandAnswers>(config, ((int)_answersForSMSCommandsPeriod.SelectedItem).ToString());
			_memoryMapService.SetParam<CpxSmsLimitsMaxQuantity>(config, (uint)_maxQuantity.Value);
			// The counter value is in minutes, as set by NewCounterReset, and is converted back to
			// the stored unit that Initialize reads.
			var counter = _counterReset.SelectedValueInCustomValueType.Value;
			_memoryMapService.SetParam<CpxSmsLimitsCounterReset>(config, (uint)Converters.MinutesToTenMiliseconds(counter));

			// Each Prepare method writes a different slot table and they share no state, so their
			// order does not matter.
			PrepareSmsForward(device);

			PreparePhoneNumbers(device);

			PrepareSmsMessagesCustom(device);

			PrepareSmsNotifications(device);

			_logger.Info($"{this} updated context");
		}

		/// <summary>
		/// Returns the SMS notification events of the group first, then those of its subgroups
		/// depth-first. The cast assumes every such event is a CpxMonitoringEventModel.
		/// </summary>
		private IList<CpxMonitoringEventModel> GetMonitoringEvents(MonitoringEventGroupModel monitoringEventGroup)
		{
			var items = monitoringEventGroup.MonitoringEvents.Where(x => x.IsSmsNotificationEvent)
				.Cast<CpxMonitoringEventModel>()
				.ToList();

			foreach (var subGroup in monitoringEventGroup.SubGroups)
			{
				items.AddRange(GetMonitoringEvents(subGroup));
			}

			return items;
		}

		private ICollection<GroupExpanderListItemModel> GetSmsEventsGroups()
		{
			// Cleared first so that a rebuild does not keep combo boxes from the previous tree.
			_comboBoxesWithActions.Clear();
			var groups = new List<GroupExpanderListItemModel>();
			foreach (var monitoringEventGroup in AllEventGroups)
			{
				var group = new GroupExpanderListItemModel
				{
					Id = monitoringEventGroup.Id,
					Text = monitoringEventGroup.Name,
					Info = monitoringEventGroup.DescriptionForNotifications
				};
				AddSubGroupsAndEvents(group, monitoringEventGroup);
				// Groups that end up with no combo boxes are left out of the page.
				if (group.Items.Count > 0)
				{
					groups.Add(group);
				}
			}
			// Runs once all combo boxes exist, so each parent summary is computed over its
			// complete child list.
			foreach (var comboBoxesWithAction in _comboBoxesWithActions)
			{
				UpdateParentExtraInfo( comboBoxesWithAction);
			}
			return groups;
		}

		private void UpdateComboBoxItems(IEnumerable<int> removedIndexes = null)
		{
			var groups = SmsEventsGroup.Items.OfType<GroupExpanderListItemModel>();
			foreach (var monitoringGroup in groups)
			{
				var comboBoxes = GetComboBoxes(monitoringGroup);
				foreach (var comboBox in comboBoxes)
				{
					// prevSelectedIndex is -1 when the selected item is not in the old list, for
					// example before texts were first loaded; that case falls back to 0.
					var prevSelectedIndex = comboBox.ComboBoxItems.IndexOf(comboBox.SelectedItemObservable);
					// Counts the removed positions at or before the old selection. With
					// removedIndexes [1, 2] and an old index of 4, two are counted and the new
					// index is 2.
					var removedCount = removedIndexes == null ? 0 : removedIndexes.Count(i => i <= prevSelectedIndex);

					// Item 0 (None) is kept, and every current text follows it, so text k is at
					// index k+1.
					comboBox.ComboBoxItems = comboBox.ComboBoxItems.Take(1).Concat(SmsMessagesCustom.Select(m => m.Message)).ToList();
					// Falls back to 0 ("none") when the selected text was removed, or when the
					// shifted index is negative or past the rebuilt list.
					var newSelectedIndex = removedIndexes?.Contains(prevSelectedIndex) != true &&
					                       prevSelectedIndex - removedCount >= 0 &&
					                       prevSelectedIndex - removedCount < comboBox.ComboBoxItems.Count
						? prevSelectedIndex - removedCount
						: 0;
					comboBox.SelectedIndex = newSelectedIndex;
					// Both the index and the item are set so that they agree with the rebuilt
					// list.
					comboBox.SelectedItem = comboBox.ComboBoxItems[newSelectedIndex];
				}
			}
		}

		/// <summary>
		/// Refreshes each event combo box's label and visibility through MonitoringHelper every
		/// time the view appears. Only combo boxes with a MonitoringEvent are touched, and only the
		/// non-auto-number branch of AddSubGroupsAndEvents sets one.
		/// </summary>
		public override void ViewAppeared()
		{
			base.ViewAppeared();

			var groups = SmsEventsGroup.Items.OfType<GroupExpanderListItemModel>();

			foreach (var group in groups)
			{
				var comboBoxes = GetComboBoxes(group);
				foreach (var comboBox in comboBoxes)
				{
					if (comboBox is ComboBoxMonitoringItemModel comboBoxMonitoring)
					{
						if (comboBoxMonitoring.MonitoringEvent != null)
						{
							var id = _monitoringHelper.GetMonitoringEventControlName(comboBoxMonitoring.MonitoringEvent,
								false, out var isEnabled);
							comboBoxMonitoring.Text = id;
							comboBoxMonitoring.IsVisibleExpanded = isEnabled;
							comboBoxMonitoring.IsVisible = isEnabled;
						}
					}
				}
			}
		}

		private IList<ComboBoxListItemModel> GetComboBoxes(GroupExpanderListItemModel group)
		{
			var result = new List<ComboBoxListItemModel>();
			GetComboBoxes(group, ref result);
			return result;
		}

		/// <summary>
		/// Depth-first walk that flattens nested expanders into a single list of combo boxes, in
		/// display order.
		/// </summary>
		private void GetComboBoxes(GroupExpanderListItemModel @group, ref List<ComboBoxListItemModel> result)
		{
			foreach (var listItem in group.Items)
			{
				if (listItem is GroupExpanderListItemModel expanderModel)
				{
					GetComboBoxes(expanderModel, ref result);
				}
				else if (listItem is ComboBoxListItemModel comboBox)
				{
					result.Add(comboBox);
				}
			}
		}

		/// <summary>
		/// Two layouts depend on whether the device supports SMS message auto numbering. With
		/// support, each subgroup that has device events becomes a single combo box covering all of
		/// them, and only alarm and trouble events get their own combo box. Without support,
		/// subgroups become nested expanders, and every SMS notification event gets its own combo
		/// box.
		/// </summary>
		private void AddSubGroupsAndEvents(ListItemModel mainGroup, MonitoringEventGroupModel monitoringEventGroup)
		{
			foreach (var subGroup in monitoringEventGroup.SubGroups)
			{
				if (_context.CurrentContext.Properties.Support.SmsMessageAutoNumber)
				{
					// Subgroups are not recursed in this mode; their device events are all
					// attached to one combo box.
					var deviceEvents = subGroup.GetDeviceEvents();
					if (deviceEvents.Count() > 0)
					{
						var expander = new ComboBoxMonitoringItemModel
						{
							Id = subGroup.Id,
							Text = subGroup.Name,
							ExtraData = deviceEvents,
							Parent = mainGroup
						};
						// Changing this combo box's selection refreshes its parent's summary.
						expander.ChangeStateActionWithCaller += UpdateParentExtraInfo;
						expander.ComboBoxItems = new List<object> { Resource.None };
						mainGroup.Items.Add(expander);
						_comboBoxesWithActions.Add(expander);
					}
				}
				else
				{
					var expander = new GroupExpanderListItemModel
					{
						Id = subGroup.Id,
						Text = subGroup.Name,
						Parent = mainGroup
					};

					// The nested expander is kept only if the recursion put at least one item into
					// it.
					AddSubGroupsAndEvents(expander, subGroup);
					if (expander.Items.Count > 0)
					{
						mainGroup.Items.Add(expander);
					}
				}
			}

			foreach (var monitoringEvent in monitoringEventGroup.MonitoringEvents)
			{
				if (monitoringEvent.IsSmsNotificationEvent)
				{
					var deviceEvent = monitoringEvent.DeviceEvent;

					var comboBox = new ComboBoxMonitoringItemModel
					{
						Id = deviceEvent.Id,
						Text = monitoringEvent.Name,
						ExtraData = new List<MonitoringEventBase> {monitoringEvent.DeviceEvent},
						Parent = mainGroup
					};
					comboBox.ChangeStateActionWithCaller += UpdateParentExtraInfo;
					comboBox.ComboBoxItems = new List<object> {Resource.None};

					if (_context.CurrentContext.Properties.Support.SmsMessageAutoNumber)
					{
						if (monitoringEvent.MonitoringGroupType == MonitoringGroupType.Troubles)
						{
							// Each trouble event is paired with the restore event of the same
							// event type in the same group. First throws if no such restore event
							// exists.
							var openEvent = monitoringEventGroup.MonitoringEvents
								.ToList().First(e => e.DeviceEvent.EventType == monitoringEvent.DeviceEvent.EventType &&
						                             e.MonitoringGroupType == MonitoringGroupType.Restores);
							comboBox.ExtraData = new List<MonitoringEventBase> {deviceEvent, openEvent.DeviceEvent};
						}

						// Only alarm and trouble events get their own combo box here. A restore
						// event reaches its text through the paired trouble combo box.
						if (monitoringEvent.MonitoringGroupType == MonitoringGroupType.Alarms ||
						    monitoringEvent.MonitoringGroupType == MonitoringGroupType.Troubles)
						{
							comboBox.Text = monitoringEvent.NameGrouped;
							mainGroup.Items.Add(comboBox);
						}
					}
					else
					{
						// The placeholder {1} in the event name is filled with the event number.
						var name = monitoringEvent.Name.Replace("{1}",
							$"{monitoringEvent.DeviceEvent.EventNumber}");
						comboBox.Text = name;
						// Setting MonitoringEvent lets ViewAppeared refresh this combo box's label
						// and visibility.
						comboBox.MonitoringEvent = monitoringEvent;
						mainGroup.Items.Add(comboBox);
					}

					// Every event combo box, whether placed in the tree or not, goes onto the list
					// that gets its parent's summary refreshed after the tree is built.
					_comboBoxesWithActions.Add(comboBox);
				}
			}
		}

		private void UpdateParentExtraInfo(ListItemModel sender)
		{
			// A combo box counts as set when its selection is anything other than None, index 0.
			WindowHelper.Expander.UpdateParentExtraInfo(sender, cb => cb.SelectedIndex > 0);
		}
		#endregion
	}
}
