/*
 * Loads a transmitter's SMS settings from the current configuration into list-item models and
 * observable collections, lets the user edit them through dialogs, and writes them back into the
 * device configuration on request. Loading starts only when a NewConfigurationMessage arrives.
 * Initialize then runs the section loaders in a fixed order: custom messages are loaded before
 * status messages and notifications, because both refer to messages by a 1-based index into
 * SmsMessagesCustom, with 0 meaning none. UpdateContext reverses the path and writes each section
 * into the config and into the shared observable device. Status combo boxes, notifications and
 * custom messages all share SmsMessagesCustom, so every add, edit or removal of a message is
 * pushed into the status combo boxes and the notifications. Line renumbering and role changes
 * arrive as TransmitterLinesChangedMessage and move or clear the status and notification
 * selections that point at the affected line.
 */
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;

using MvvmCross;
using MvvmCross.Commands;
using MvvmCross.ViewModels;

using GaltaLio.Domain;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.Monitoring;
using GaltaLio.Domain.Sms;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Domain.MemoryMap.Parameters;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;

using GaltaLio.Utils;
using GaltaLio.Services;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.DataContext;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;

using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using BrabeTia.MvvmApp.Models.ListModels;

using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// As an IContextUpdater it exposes UpdateContext, which copies the edited state into a device.
    /// _messenger, _navigationService, _subscriptionTokens and _logger are not declared in this
    /// class, so they come from a base class.
    /// </summary>
    public class SmsSettingsTransmitterViewModel : BaseViewModel, IContextUpdater
    {
        #region Private Fields

        /// <summary>
        /// Group items are created once in the constructor and keep their identity across reloads;
        /// only their contents change.
        /// </summary>
        private GroupListItemModel _optionsGroup;
        /// <summary>
        /// Its items are the RestrictionKind values. The selection drives the visibility of the
        /// authorized-number list and decides what UpdateContextAuthorizedNumbers writes.
        /// </summary>
        private readonly ComboBoxListItemModel _restrictionKind;

        private GroupListItemModel _statusMessagesGroup;
        private GroupListItemModel _validityPeriodGroup;
        /// <summary>
        /// These four combo boxes share one list of SmsPeriodType values. A selection is matched to
        /// the stored parameter by the enum's numeric value.
        /// </summary>
        private readonly ComboBoxListItemModel _testsSentToServerPeriodically;
        private readonly ComboBoxListItemModel _eventsSentToServerPeriod;
        private readonly ComboBoxListItemModel _eventsSentToUserPeriod;
        private readonly ComboBoxListItemModel _answersForSMSCommandsPeriod;

        private GroupListItemModel _limitsGroup;
        /// <summary>
        /// A checkable item whose child items are the six limit settings, attached in
        /// InitializeGroups. On load it is checked only when the stored counter-reset time is above
        /// zero.
        /// </summary>
        private readonly CheckableListItemModel _isLimits;
        private readonly CheckableListItemModel _isCyclicTestsSendToServer;
        private readonly CheckableListItemModel _isEventsSentToServer;
        private readonly CheckableListItemModel _isEventsSentToUser;
        private readonly CheckableListItemModel _isAnswersForSMSCommands;
        /// <summary>
        /// The slider is bounded to 1..100. A stored maximum of 0 is replaced by the parameter's
        /// default before it is shown.
        /// </summary>
        private readonly SliderListItemModel _maxQuantity;
        private readonly ComboBoxTimeItemModel _counterReset;

        private bool _isInstallerMode;
        private ObservableCollection<AuthorizedPhoneNumberModel> _authorizedPhoneNumbers;
        private ObservableCollection<SmsForwardModel> _smsForwards;
        /// <summary>
        /// Each of the four selected-index fields uses -1 for no selection. The four are kept
        /// mutually exclusive by their setters.
        /// </summary>
        private int _selectedIndexSmsForward;
        private int _selectedIndexAuthorizedNumber;
        private ObservableCollection<SmsCustomMessageModel> _smsMessagesCustom;
        private int _selectedIndexSmsMessage;
        private ObservableCollection<TransmitterSmsNotificationModel> _smsNotifications;
        private int _selectedIndexSmsNotification;
        /// <summary>
        /// Collects the status combo boxes that had a message selected at load time.
        /// InitializeStatusMessages then refreshes their parent expanders' summary from this list.
        /// </summary>
        private readonly List<ComboBoxListItemModel> _comboBoxesWithActions;
        /// <summary>
        /// While true, the change handler of every status combo box skips its total-length check
        /// and its snack bar. EditSmsMessageCustomCommand sets it around its own rebuild and does
        /// one check of its own instead.
        /// </summary>
        private bool noCombosChangeAction;
        /// <summary>
        /// Created from the observable device in Initialize on each new configuration. It supplies
        /// the display names of monitoring events and, for line events, whether they are visible.
        /// </summary>
        private MonitoringHelper _monitoringHelper;
        private readonly IMemoryMapService _memoryMapService;
        private readonly IDataContext _context;

        #endregion

        #region Public Properties

        public GroupListItemModel OptionsGroup
        {
            get => _optionsGroup;
            set => SetProperty(ref _optionsGroup, value);
        }

        public GroupListItemModel StatusMessagesGroup
        {
            get => _statusMessagesGroup;
            set => SetProperty(ref _statusMessagesGroup, value);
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

        /// <summary>
        /// Recomputed on every configuration load from the current authorization type.
        /// </summary>
        public bool IsInstallerMode
        {
            get => _isInstallerMode;
            set => SetProperty(ref _isInstallerMode, value);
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

        /// <summary>
        /// The four list selections are mutually exclusive: selecting in one list (value &gt;= 0)
        /// clears the other three. SavedIndex keeps the most recent value set, including -1; it is
        /// set after the other lists are cleared, so that clearing does not overwrite it.
        /// </summary>
        public int SelectedIndexSmsForward
        {
            get => _selectedIndexSmsForward;
            set
            {
                if (value >= 0)
                {
                    SelectedIndexAuthorizedNumber = -1;
                    SelectedIndexSmsMessage = -1;
                    SelectedIndexSmsNotification = -1;
                }
                SavedIndex = value;
                SetProperty(ref _selectedIndexSmsForward, value);
            }
        }

        /// <summary>
        /// Uses the same exclusive-selection rule as SelectedIndexSmsForward and clears the other
        /// three lists only for a real selection (0 or more).
        /// </summary>
        public int SelectedIndexAuthorizedNumber
        {
            get => _selectedIndexAuthorizedNumber;
            set
            {
                if (value >= 0)
                {
                    SelectedIndexSmsForward = -1;
                    SelectedIndexSmsMessage = -1;
                    SelectedIndexSmsNotification = -1;
                }
                SavedIndex = value;
                SetProperty(ref _selectedIndexAuthorizedNumber, value);
            }
        }

        /// <summary>
        /// Set to true by each Add*Command after a dialog returns an item. This class only ever
        /// sets it to true.
        /// </summary>
        public bool AddedItem { get; set; }

        /// <summary>
        /// Set to true by each single-item remove after an item leaves its collection. This class
        /// never sets it back to false.
        /// </summary>
        public bool RemovedItem { get; set; }

        /// <summary>
        /// Shared by all four lists, so it holds the last index assigned to any of them without
        /// telling which list it belongs to.
        /// </summary>
        public int SavedIndex { get; set; }

        public bool IsMultiList { get; set; }

        /// <summary>
        /// Also used as the header of the search result group built in Search.
        /// </summary>
        public override string Title => Resource.SmsSettings;

        #endregion

        #region ViewModel

        /// <summary>
        /// Builds every item model once. Combo-box choices come from enum values, and the models
        /// are wired into their groups. No device data is read here: values are filled in only when
        /// a NewConfigurationMessage arrives. _memoryMapService reads and writes typed parameters
        /// in a config object, and _context gives access to the current device and its observable
        /// mirror.
        /// </summary>
        public SmsSettingsTransmitterViewModel(IMemoryMapService memoryMapService, IDataContext context)
        {
            _memoryMapService = memoryMapService;
            _context = context;
            _comboBoxesWithActions = new List<ComboBoxListItemModel>();

            OptionsGroup = new GroupListItemModel { Text = Resource.SmsSettings };
            StatusMessagesGroup = new GroupListItemModel { Text = Resource.Status };
            ValidityPeriodGroup = new GroupListItemModel { Text = Resource.ValidityPeriodOfOutgoingSmsMessages };
            LimitsGroup = new GroupListItemModel { Text = Resource.Limits };

            _restrictionKind = new ComboBoxListItemModel
            {
                Text = Resource.AcceptSMSCommands,
                ComboBoxItems = Enum.GetValues(typeof(RestrictionKind)).Cast<object>().ToList()
            };
            // A single list instance is shared by the four period combo boxes, so all four always
            // offer the same choices in the same order.
            var periods = Enum.GetValues(typeof(SmsPeriodType)).Cast<object>().ToList();
            _testsSentToServerPeriodically = new ComboBoxListItemModel { Text = Resource.TestsSentToServerPeriodically, ComboBoxItems = periods };
            _eventsSentToServerPeriod = new ComboBoxListItemModel { Text = Resource.EventsSentToServer, ComboBoxItems = periods };
            _eventsSentToUserPeriod = new ComboBoxListItemModel { Text = Resource.EventsSentToUser, ComboBoxItems = periods };
            _answersForSMSCommandsPeriod = new ComboBoxListItemModel { Text = Resource.AnswersForSMSCommands, ComboBoxItems = periods };

            _isLimits = new CheckableListItemModel { Text = Resource.Active };
            _maxQuantity = new SliderListItemModel { Text = Resource.MaximumQuantity, Min = 1, Max = 100 };
            // The counter-reset picker comes from a factory on SmsSettingsViewModel, so both SMS
            // settings pages share one time-choice setup.
            _counterReset = SmsSettingsViewModel.NewCounterReset();
            _isCyclicTestsSendToServer = new CheckableListItemModel { Text = Resource.TestsSentToServerPeriodically };
            _isEventsSentToServer = new CheckableListItemModel { Text = Resource.EventsSentToServer };
            _isEventsSentToUser = new CheckableListItemModel { Text = Resource.EventsSentToUser };
            _isAnswersForSMSCommands = new CheckableListItemModel { Text = Resource.AnswersForSMSCommands };

            // InitializeCollections needs StatusMessagesGroup, which is created above.
            // InitializeGroups then attaches the fixed item lists. The status group stays empty
            // until a configuration is loaded.
            InitializeCollections();
            InitializeGroups();
            // The returned tokens are kept in _subscriptionTokens. An MvvmCross messenger
            // subscription stays active only while its token is referenced.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<BrabeTia.MvvmApp.Messages.SearchMessage>(Search));
            _subscriptionTokens.Add(_messenger.Subscribe<TransmitterLinesChangedMessage>(TransmitterLinesChanged));
        }

        /// <summary>
        /// Assigning ChangeStateAction replaces any earlier handler, so calling this again on each
        /// configuration load does not stack handlers. When the restriction kind changes, the list
        /// height and the visibility flag of the authorized numbers are re-read by the view.
        /// </summary>
        private void AddActions()
        {
            _restrictionKind.ChangeStateAction = new Action(() =>
            {
                RaisePropertyChanged(() => AuthorizedListHeight);
                RaisePropertyChanged(() => IsAuthorizedPhoneNumbers);
            });
        }

        /// <summary>
        /// The limit settings hang under _isLimits rather than directly under LimitsGroup, which
        /// gives LimitsGroup a single item (the Active check) with six children.
        /// StatusMessagesGroup is not filled here, because its tree depends on the loaded device.
        /// </summary>
        private void InitializeGroups()
        {
            OptionsGroup.Items = new List<ListItemModel> { _restrictionKind };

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

            LimitsGroup.Items = new List<ListItemModel> { _isLimits };
        }

        /// <summary>
        /// Each collection's change handler raises both the collection and its header text, because
        /// the headers show a live count or byte total. Only adds, removals and replacements fire
        /// CollectionChanged; editing a property of an item in place does not.
        /// </summary>
        private void InitializeCollections()
        {
            SmsForwards = new ObservableCollection<SmsForwardModel>();
            SmsForwards.CollectionChanged += (sender, args) =>
            {
                RaisePropertyChanged(() => SmsForwards);
                RaisePropertyChanged(() => SmsForwardHeaderText);
            };

            AuthorizedPhoneNumbers = new ObservableCollection<AuthorizedPhoneNumberModel>();
            AuthorizedPhoneNumbers.CollectionChanged += (sender, args) =>
            {
                RaisePropertyChanged(() => AuthorizedPhoneNumbers);
                RaisePropertyChanged(() => AuthorizedPhoneNumbersHeaderText);
            };

            SmsMessagesCustom = new ObservableCollection<SmsCustomMessageModel>();
            SmsMessagesCustom.CollectionChanged += (sender, args) =>
            {
                RaisePropertyChanged(() => SmsMessagesCustom);
                RaisePropertyChanged(() => SmsMessagesCustomHeaderText);
            };

            SmsNotifications = new ObservableCollection<TransmitterSmsNotificationModel>();
            SmsNotifications.CollectionChanged += (sender, args) =>
            {
                RaisePropertyChanged(() => SmsNotifications);
                RaisePropertyChanged(() => SmsNotificationsHeaderText);
            };

            // Clears any status tree. Items may be null here, hence the null-conditional call.
            StatusMessagesGroup.Items?.Clear();
        }

        /// <summary>
        /// Builds one result group titled with the page name. The four item groups are searched
        /// through SearchAssistant. Each collection entry is then matched as "header -&gt; item
        /// text", lower-cased on both sides, so the match ignores case. Example: searching
        /// "forward" matches every SMS forward if the forwarding header contains that word, even
        /// when no number does.
        /// </summary>
        private void Search(BrabeTia.MvvmApp.Messages.SearchMessage message)
        {
            var elementsGroup = new SearchedElementsGroup { Header = Title };

            SearchAssistant.AddGroup(this, _optionsGroup, elementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _validityPeriodGroup, elementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _limitsGroup, elementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _statusMessagesGroup, elementsGroup, message.SearchText);

            foreach (var notification in SmsNotifications)
            {
                // Because the header is part of the compared string, a search text found in the
                // notifications header matches every notification.
                var smsNotificationsMessage = string.Join(" -> ", SmsNotificationsHeaderText, notification.ToSearchString());
                if (smsNotificationsMessage.ToLower().Contains(message.SearchText.ToLower()))
                {
                    elementsGroup.SearchedElements.Add(new SearchedElement
                    {
                        Item = notification,
                        Message = smsNotificationsMessage,
                        ViewModel = this
                    });
                }
            }

            foreach (var forward in SmsForwards)
            {
                var smsForwardMessage = string.Join(" -> ", SmsForwardHeaderText, forward.ToSearchString());
                if (smsForwardMessage.ToLower().Contains(message.SearchText.ToLower()))
                {
                    elementsGroup.SearchedElements.Add(new SearchedElement
                    {
                        Item = forward,
                        Message = smsForwardMessage,
                        ViewModel = this
                    });
                }
            }

            // Authorized numbers are searched only in selected-numbers mode, the only mode in
            // which the list has a non-zero height and is shown.
            if (IsAuthorizedPhoneNumbers)
            {
                foreach (var number in AuthorizedPhoneNumbers)
                {
                    var phoneNumberMessage = string.Join(" -> ", AuthorizedPhoneNumbersHeaderText, number.ToSearchString());
                    if (phoneNumberMessage.ToLower().Contains(message.SearchText.ToLower()))
                    {
                        elementsGroup.SearchedElements.Add(new SearchedElement
                        {
                            Item = number,
                            Message = phoneNumberMessage,
                            ViewModel = this
                        });
                    }
                }
            }

            foreach (var smsMessage in SmsMessagesCustom)
            {
                var smsCustomMessage = string.Join(" -> ", SmsMessagesCustomHeaderText, smsMessage.ToSearchString());
                if (smsCustomMessage.ToLower().Contains(message.SearchText.ToLower()))
                {
                    elementsGroup.SearchedElements.Add(new SearchedElement
                    {
                        Item = smsMessage,
                        Message = smsCustomMessage,
                        ViewModel = this
                    });
                }
            }

            // The group is added even when it holds no elements, so the page always contributes a
            // group to the search result.
            message.SearchElementsGroups.Add(elementsGroup);
        }

        #endregion

        #region Sms Forward

        /// <summary>
        /// Shows used against available slots. For example, 3 forwards on a device that allows 8
        /// gives the header text followed by "3/8".
        /// </summary>
        public string SmsForwardHeaderText =>
            $"{Resource.SmsForwarding}  {SmsForwards.Count}/{_context.ObservableDevice.Counts.SmsForwards}";

        /// <summary>
        /// Used as a fire-and-forget command, so it returns void. When every slot is taken it shows
        /// an alert and opens no dialog. A null dialog result means the user cancelled. Selecting
        /// the new last row also clears the selection in the other three lists.
        /// </summary>
        public async void AddSmsForwardCommand()
        {
            if (SmsForwards.Count >= _context.ObservableDevice.Counts.SmsForwards)
            {
                _messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.AllSmsForwardingsAreOccupied)));
                return;
            }

            var viewModel = Mvx.IoCProvider.IoCConstruct<AddSmsForwardDialogViewModel>();
            viewModel.Title = Resource.AddSmsForwarding;

            var result = await _navigationService.Navigate<SmsForwardModel>(viewModel);
            if (result == null)
            {
                return;
            }

            SmsForwards.Add(result);
            AddedItem = true;
            SelectedIndexSmsForward = SmsForwards.Count - 1;
        }

        /// <summary>
        /// The dialog receives the existing model as its parameter and returns a separate model.
        /// Only Sender and Recipient are copied back onto the item already in the list, so the
        /// collection keeps the same instance and raises no CollectionChanged. The element is
        /// expected to be in SmsForwards.
        /// </summary>
        public async void EditSmsForwardCommand(object element)
        {
            if (!(element is SmsForwardModel editingItem))
            {
                return;
            }

            var editingItemIndex = SmsForwards.IndexOf(editingItem);

            var viewModel = Mvx.IoCProvider.IoCConstruct<AddSmsForwardDialogViewModel>();
            viewModel.Title = Resource.EditSmsForwarding;

            var result =
                await _navigationService.Navigate<SmsForwardModel, SmsForwardModel>(viewModel,
                    SmsForwards[editingItemIndex]);
            if (result == null)
            {
                return;
            }

            SmsForwards[editingItemIndex].Recipient = result.Recipient;
            SmsForwards[editingItemIndex].Sender = result.Sender;
        }

        /// <summary>
        /// The elements argument is any enumerable of SmsForwardModel, such as a multi-selection.
        /// It is copied into an array first, so removing items from SmsForwards cannot disturb
        /// enumeration of a live selection. One confirmation covers all items, and each item is
        /// then removed without another dialog.
        /// </summary>
        public async void RemoveSmsForwardAsyncCommand(object elements)
        {
            var modelsCollection = ((IEnumerable)elements).Cast<SmsForwardModel>().ToArray();
            if (modelsCollection.Length == 0)
            {
                return;
            }

            var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
            var result = await _navigationService.Navigate<int, bool>(removeDialog, modelsCollection.Length);
            if (!result)
            {
                return;
            }

            foreach (var model in modelsCollection)
            {
                await RemoveSmsForwardCommand(model, false);
            }
        }

        /// <summary>
        /// Returns false only when the user declines the confirmation. Afterwards the selection
        /// stays at the same position, or moves back one if the last row was removed. Example: with
        /// 3 items, removing index 2 leaves count 2 equal to the index, so index 1 is selected.
        /// Removing index 0 selects the new index 0. An emptied list gets -1.
        /// </summary>
        public async Task<bool> RemoveSmsForwardCommand(SmsForwardModel smsForward, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var result = await _navigationService.Navigate<int, bool>(removeDialog, 1);
                if (!result)
                {
                    return false;
                }
            }

            var index = SmsForwards.IndexOf(smsForward);
            SmsForwards.Remove(smsForward);
            RemovedItem = true;

            if (SmsForwards.Count > 0)
            {
                if (SmsForwards.Count == index)
                {
                    index--;
                }

                SelectedIndexSmsForward = index;
            }
            else
            {
                SelectedIndexSmsForward = -1;
            }

            return true;
        }
        #endregion

        #region Authorized Phones Numbers

        /// <summary>
        /// Returns 0 to collapse the list unless numbers are restricted to a selected set;
        /// otherwise it returns NaN, which leaves the height unset. The cast unboxes SelectedItem,
        /// so the combo box must hold a RestrictionKind.
        /// </summary>
        public double AuthorizedListHeight =>
            (RestrictionKind)_restrictionKind.SelectedItem == RestrictionKind.FromSelectedNumbers ? double.NaN : 0;

        /// <summary>
        /// Read by Search and by the view. Raised together with AuthorizedListHeight whenever the
        /// restriction kind changes, through the action set in AddActions.
        /// </summary>
        public bool IsAuthorizedPhoneNumbers => (RestrictionKind) _restrictionKind.SelectedItem ==
                                                RestrictionKind.FromSelectedNumbers;

        /// <summary>
        /// Shows the count of entered numbers against the device's slot count for authorized SMS
        /// numbers.
        /// </summary>
        public string AuthorizedPhoneNumbersHeaderText =>
            $"{Resource.AcceptSMSCommandsFromNumbersBelow}  {AuthorizedPhoneNumbers.Count}/{_context.ObservableDevice.Counts.AuthorizedSmsPhoneNumbers}";

        /// <summary>
        /// Follows the same capacity check, cancel-on-null and select-new-row sequence as
        /// AddSmsForwardCommand.
        /// </summary>
        public async void AddAuthorizedPhoneNumberCommand()
        {
            if (AuthorizedPhoneNumbers.Count >= _context.ObservableDevice.Counts.AuthorizedSmsPhoneNumbers)
            {
                _messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.AllAuthorizedNumbersAreOccupied)));
                return;
            }

            var viewModel = Mvx.IoCProvider.IoCConstruct<AddAuthorizedNumberDialogViewModel>();
            viewModel.Title = Resource.AddAuthorizedPhoneNumber;

            var result = await _navigationService.Navigate<AuthorizedPhoneNumberModel>(viewModel);
            if (result == null)
            {
                return;
            }

            AuthorizedPhoneNumbers.Add(result);
            AddedItem = true;

            SelectedIndexAuthorizedNumber = AuthorizedPhoneNumbers.Count - 1;
        }

        /// <summary>
        /// Only PhoneNumber is copied from the dialog result, so the list keeps the same model
        /// instance.
        /// </summary>
        public async void EditAuthorizedPhoneNumberCommand(object element)
        {
            if (!(element is AuthorizedPhoneNumberModel editingItem))
            {
                return;
            }

            var editingItemIndex = AuthorizedPhoneNumbers.IndexOf(editingItem);

            var viewModel = Mvx.IoCProvider.IoCConstruct<AddAuthorizedNumberDialogViewModel>();
            viewModel.Title = Resource.EditAuthorizedPhoneNumber;

            var result =
                await _navigationService.Navigate<AuthorizedPhoneNumberModel, AuthorizedPhoneNumberModel>(viewModel,
                    AuthorizedPhoneNumbers[editingItemIndex]);
            if (result == null)
            {
                return;
            }

            AuthorizedPhoneNumbers[editingItemIndex].PhoneNumber = result.PhoneNumber;
        }

        /// <summary>
        /// Same flow as RemoveSmsForwardAsyncCommand: the elements are materialised, confirmed once
        /// with their count, and then removed one by one without further prompts.
        /// </summary>
        public async void RemoveAuthorizedPhonesAsyncCommand(object elements)
        {
            var modelsCollection = ((IEnumerable)elements).Cast<AuthorizedPhoneNumberModel>().ToArray();
            if (modelsCollection.Length == 0)
            {
                return;
            }

            var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
            var result = await _navigationService.Navigate<int, bool>(removeDialog, modelsCollection.Length);
            if (!result)
            {
                return;
            }

            foreach (var model in modelsCollection)
            {
                await RemoveAuthorizedPhoneNumberCommand(model, false);
            }
        }

        /// <summary>
        /// Uses the same selection rule after removal as RemoveSmsForwardCommand: keep the
        /// position, step back one at the end, or -1 when the list is empty.
        /// </summary>
        public async Task<bool> RemoveAuthorizedPhoneNumberCommand(AuthorizedPhoneNumberModel phoneNumber,
            bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var result = await _navigationService.Navigate<int, bool>(removeDialog, 1);
                if (!result)
                {
                    return false;
                }
            }

            var index = AuthorizedPhoneNumbers.IndexOf(phoneNumber);
            AuthorizedPhoneNumbers.Remove(phoneNumber);
            RemovedItem = true;

            if (AuthorizedPhoneNumbers.Count > 0)
            {
                if (AuthorizedPhoneNumbers.Count == index)
                {
                    index--;
                }

                SelectedIndexAuthorizedNumber = index;
            }
            else
            {
                SelectedIndexAuthorizedNumber = -1;
            }

            return true;
        }

        #endregion

        #region Custom Messages

        /// <summary>
        /// Unlike the other headers, this one shows the bytes used by all custom messages against a
        /// byte budget, not a count. Example: "Hi" and "Olá" give 2 + 4 = 6, because "á" takes two
        /// bytes in UTF-8.
        /// </summary>
        public string SmsMessagesCustomHeaderText =>
            $"{Resource.CustomSmsMessages}  ({Resource.TotalLength} {SmsMessagesTotalLength}/{_context.ObservableDevice.Counts.SmsMessagesTotal})";

        /// <summary>
        /// Totals the bytes selected in the status combo boxes against the status budget. It is
        /// refreshed through the change handler each status combo box gets in
        /// AddSubGroupsAndEvents.
        /// </summary>
        public string SmsStatusCustomHeaderText =>
            $"{Resource.Status}  ({Resource.TotalLength} {GetStatusTotalLength()}/{_context.ObservableDevice.Counts.SmsStatusMessagesTotal})";

        /// <summary>
        /// Measured in UTF-8 bytes rather than characters, as are all the budgets on this page.
        /// </summary>
        private int SmsMessagesTotalLength =>
            SmsMessagesCustom.Sum(m => System.Text.Encoding.UTF8.GetBytes(m.Message).Length);

        public ObservableCollection<SmsCustomMessageModel> SmsMessagesCustom
        {
            get => _smsMessagesCustom;
            set => SetProperty(ref _smsMessagesCustom, value);
        }

        /// <summary>
        /// Selecting a custom message clears the other three selections. Values below 0 only record
        /// themselves.
        /// </summary>
        public int SelectedIndexSmsMessage
        {
            get => _selectedIndexSmsMessage;
            set
            {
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

        /// <summary>
        /// Sums over the top-level expanders of the status tree. A message chosen by several status
        /// events is counted once per event, so the total can exceed the length of all custom
        /// messages together.
        /// </summary>
        private int GetStatusTotalLength()
        {
            var totalLength = 0;
            foreach (var item in StatusMessagesGroup.Items)
            {
                totalLength += GetStatusTotalLength(item);
            }

            return totalLength;
        }

        /// <summary>
        /// Descends into nested expanders and counts only combo boxes whose selection is neither
        /// the None entry nor the combo box's EmptyListText. It measures the UTF-8 bytes of the
        /// selection's ToString().
        /// </summary>
        private int GetStatusTotalLength(ListItemModel item)
        {
            var totalLength = 0;
            foreach (var subItem in item.Items)
            {
                if (subItem is GroupExpanderListItemModel)
                {
                    totalLength += GetStatusTotalLength(subItem);
                }
                else if (subItem is ComboBoxListItemModel comboBox &&
                         comboBox.SelectedItem.ToString() != Resource.None)
                {
                    if (comboBox.SelectedItem?.ToString() != comboBox.EmptyListText)
                    {
                        totalLength += System.Text.Encoding.UTF8.GetBytes(comboBox.SelectedItem.ToString()).Length;
                    }
                }
            }

            return totalLength;
        }

        /// <summary>
        /// The first check refuses when the budget is already full or over it. The exact check has
        /// to wait until the new message's length is known.
        /// </summary>
        public async void AddSmsMessageCustomCommand()
        {
            var smsMessagesLength = SmsMessagesTotalLength;

            if (smsMessagesLength >= _context.ObservableDevice.Counts.SmsMessagesTotal)
            {
                _messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.AllSmsMessagesCustomAreOccupied)));
                return;
            }

            var viewModel = Mvx.IoCProvider.IoCConstruct<AddSmsMessageCustomDialogTransmitterViewModel>();
            viewModel.Title = Resource.AddSmsCustomMessage;

            var result = await _navigationService.Navigate<SmsCustomMessageModel>(viewModel);
            if (result == null)
            {
                return;
            }

            // The byte total is checked again once the dialog returns, because the new message may
            // fit the earlier free-space check but not the remaining budget. As above, the new
            // message is measured in UTF-8 bytes.
            if (System.Text.Encoding.UTF8.GetBytes(result.Message).Length + smsMessagesLength > _context.ObservableDevice.Counts.SmsMessagesTotal)
            {
                _messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.AllSmsMessagesCustomAreOccupied)));
                return;
            }

            SmsMessagesCustom.Add(result);
            AddedItem = true;

            SelectedIndexSmsMessage = SmsMessagesCustom.Count - 1;

            // No removal indexes are passed: the new message is appended at the end, so every
            // existing selection keeps its index.
            UpdateComboBoxItems();
        }

        /// <summary>
        /// The dialog gets the current model, and its result is checked against the budget with the
        /// edited message left out of the total. Example: with a budget of 100, the other messages
        /// using 70 bytes and a new text of 35 bytes, 105 &gt; 100, so the edit is refused before
        /// anything changes.
        /// </summary>
        public async void EditSmsMessageCustomCommand(object element)
        {
            if (!(element is SmsCustomMessageModel editingItem))
            {
                return;
            }

            var editingItemIndex = SmsMessagesCustom.IndexOf(editingItem);

            var viewModel = Mvx.IoCProvider.IoCConstruct<AddSmsMessageCustomDialogTransmitterViewModel>();
            viewModel.Title = Resource.EditSmsCustomMessage;

            var result =
                await _navigationService.Navigate<SmsCustomMessageModel, SmsCustomMessageModel>(viewModel,
                    SmsMessagesCustom[editingItemIndex]);
            if (result == null)
            {
                return;
            }

            var oldMessagesLength = SmsMessagesCustom
                .Except(new [] { SmsMessagesCustom[editingItemIndex] })
                .Sum(m => System.Text.Encoding.UTF8.GetBytes(m.Message).Length);
            // The edited message is counted in UTF-8 bytes, as the other totals are.
            if (System.Text.Encoding.UTF8.GetBytes(result.Message).Length + oldMessagesLength >
                _context.ObservableDevice.Counts.SmsMessagesTotal)
            {
                _messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.AllSmsMessagesCustomAreOccupied)));
                return;
            }

            // The old text is kept for two purposes: to undo the edit if the status budget is
            // exceeded, and to find notifications whose test message still holds the old text.
            string previousMessage = string.Copy(SmsMessagesCustom[editingItemIndex].Message);
            SmsMessagesCustom[editingItemIndex].Message = result.Message;

            // With the per-combo-box check switched off, rebuilding the status combo boxes raises
            // no alert. The single check below decides instead, and on failure it restores the old
            // text and rebuilds again before the flag is cleared.
            noCombosChangeAction = true;
            UpdateComboBoxItems();
            // The status budget is separate from the custom-message budget. A message picked by
            // several status events counts once per event, so lengthening it can break this budget
            // even though it passed the check above.
            if (GetStatusTotalLength() > _context.ObservableDevice.Counts.SmsStatusMessagesTotal)
            {
                SmsMessagesCustom[editingItemIndex].Message = previousMessage;
                UpdateComboBoxItems();

                _messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.TotalLengthOfStatusMessagesWasExceeded)));
            }
            noCombosChangeAction = false;

            // Notifications hold their test message as text, not as a reference, so they are
            // matched by the previous text. After a rollback the message equals previousMessage
            // again, and this loop writes the same text back.
            foreach (var notification in SmsNotifications.Where(n => n.TestMessage == previousMessage))
            {
                notification.TestMessage = SmsMessagesCustom[editingItemIndex].Message;
            }
            // An in-place edit of Message raises no CollectionChanged, so the byte-total header
            // has to be refreshed explicitly.
            await RaisePropertyChanged(() => SmsMessagesCustomHeaderText);
        }

        /// <summary>
        /// When the selection is empty or the user declines, nothing is removed, although in the
        /// empty case the status combo boxes and notifications are still refreshed. Removal indexes
        /// are 1-based so that they line up with the combo-box positions, where index 0 is the None
        /// entry.
        /// </summary>
        public async void RemoveSmsMessageCustomCommand(object elements)
        {
            var modelsCollection = ((IEnumerable)elements).Cast<SmsCustomMessageModel>().ToArray();
            var removedIndexes = new List<int>();
            if (modelsCollection.Length != 0)
            {
                var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var result = await _navigationService.Navigate<int, bool>(removeDialog, modelsCollection.Length);
                if (!result)
                {
                    return;
                }

                // Taken before any removal, because IndexOf returns -1 once an item is gone.
                // Example: removing the first and third messages gives {1, 3}.
                removedIndexes = modelsCollection.Select(m => SmsMessagesCustom.IndexOf(m) + 1).ToList();

                foreach (var model in modelsCollection)
                {
                    await RemoveSmsMessageCustomCommand(model, false);
                }
            }

            UpdateComboBoxItems(removedIndexes);
            UpdateComboBoxSmsNotifications();
        }

        /// <summary>
        /// Drops every notification event whose message is no longer in SmsMessagesCustom.
        /// Membership uses the collection's equality test for the message models.
        /// </summary>
        private void UpdateComboBoxSmsNotifications()
        {
            foreach (var notification in SmsNotifications)
            {
                notification.SelectedEvents = notification.SelectedEvents
                    .Where(e => SmsMessagesCustom.Contains(e.Message)).ToList();
            }
        }

        /// <summary>
        /// Uses the same confirmation and selection rule as the other single-item removals. The
        /// caller is left to refresh the combo boxes and notifications.
        /// </summary>
        public async Task<bool> RemoveSmsMessageCustomCommand(SmsCustomMessageModel smsMessage,
            bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var result = await _navigationService.Navigate<int, bool>(removeDialog, 1);
                if (!result)
                {
                    return false;
                }
            }

            var index = SmsMessagesCustom.IndexOf(smsMessage);
            SmsMessagesCustom.Remove(smsMessage);
            RemovedItem = true;

            if (SmsMessagesCustom.Count > 0)
            {
                if (SmsMessagesCustom.Count == index)
                {
                    index--;
                }

                SelectedIndexSmsMessage = index;
            }
            else
            {
                SelectedIndexSmsMessage = -1;
            }

            return true;
        }

        #endregion

        #region SmsNotifications

        public ObservableCollection<TransmitterSmsNotificationModel> SmsNotifications
        {
            get => _smsNotifications;
            set => SetProperty(ref _smsNotifications, value);
        }

        /// <summary>
        /// Shows used against available notification slots, one slot per phone number.
        /// </summary>
        public string SmsNotificationsHeaderText =>
            $"{Resource.SmsNotifications}  {SmsNotifications.Count}/{_context.ObservableDevice.Counts.SmsNotifications}";

        public int SelectedIndexSmsNotification
        {
            get => _selectedIndexSmsNotification;
            set
            {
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

        /// <summary>
        /// Same batch flow as the other list removals: materialise, confirm once, then remove each
        /// item without a dialog.
        /// </summary>
        public async void RemoveSmsNotificationsCommand(object elements)
        {
            var modelsCollection = ((IEnumerable)elements).Cast<TransmitterSmsNotificationModel>().ToArray();
            if (modelsCollection.Length == 0)
            {
                return;
            }

            var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
            var result = await _navigationService.Navigate<int, bool>(removeDialog, modelsCollection.Length);
            if (!result)
            {
                return;
            }

            foreach (var model in modelsCollection)
            {
                await RemoveSmsNotificationCommand(model, false);
            }
        }

        /// <summary>
        /// A notification's position is also its phone number index on save, so removing one shifts
        /// the indexes written for every later notification.
        /// </summary>
        public async Task<bool> RemoveSmsNotificationCommand(TransmitterSmsNotificationModel smsNotification,
            bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var removeDialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var result = await _navigationService.Navigate<int, bool>(removeDialog, 1);
                if (!result)
                {
                    return false;
                }
            }

            var index = SmsNotifications.IndexOf(smsNotification);
            SmsNotifications.Remove(smsNotification);
            RemovedItem = true;

            if (SmsNotifications.Count > 0)
            {
                if (SmsNotifications.Count == index)
                {
                    index--;
                }

                SelectedIndexSmsNotification = index;
            }
            else
            {
                SelectedIndexSmsNotification = -1;
            }

            return true;
        }

        /// <summary>
        /// The dialog gets SmsMessagesCustom as its parameter, the messages a notification may
        /// choose from. The test-message delay is one shared value: a non-zero delay from the
        /// dialog is copied to every notification, and 0 leaves the others unchanged. On save only
        /// the first notification's delay is written.
        /// </summary>
        public async void AddSmsNotificationCommand()
        {
            if (SmsNotifications.Count >= _context.ObservableDevice.Counts.SmsNotifications)
            {
                _messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.AllSmsNotificationsAreOccupied)));
                return;
            }

            var viewModel = Mvx.IoCProvider.IoCConstruct<AddTransmitterSmsNotificationDialogViewModel>();
            viewModel.Title = Resource.AddSmsNotification;

            var result =
                await _navigationService.Navigate<IList<SmsCustomMessageModel>, TransmitterSmsNotificationModel>(
                    viewModel, SmsMessagesCustom);
            if (result == null)
            {
                return;
            }

            SmsNotifications.Add(result);
            if (result.TestMessageDelay != 0)
            {
                foreach (var notification in SmsNotifications)
                {
                    notification.TestMessageDelay = result.TestMessageDelay;
                }
            }
            AddedItem = true;

            SelectedIndexSmsNotification = SmsNotifications.Count - 1;
        }

        /// <summary>
        /// Rebuilds each notification's selected events after a line change. Events that are not
        /// line events are kept. The renumbered line's events follow it to the new event number of
        /// the same type when one exists; line events are otherwise kept only if the old event
        /// still exists. On a role change every line selection is dropped.
        /// </summary>
        public void UpdateSmsNotificationLines(TransmitterLinesChangedMessage message)
        {
            // Collects every zone and output event flagged for SMS notification, across all nested
            // groups. These are the selections that a line change can affect.
            var allEvents = new List<MonitoringEventModelBase>();
            foreach (var monitoringEventGroup in _context.ObservableDevice.MonitoringEventGroups)
            {
                GetAllLinesNotificationEvents(monitoringEventGroup, ref allEvents);
            }

            foreach (var smsNotification in SmsNotifications)
            {
                var selectedEvents = new List<TransmitterSmsNotificationModel.SelectedEventModel>();
                foreach (var oldSelection in smsNotification.SelectedEvents)
                {
                    // Selections that point at an event outside this set are not line events and
                    // are kept unchanged. Line-event selections survive only in the branch below,
                    // which requires an unchanged role and a different id.
                    if (allEvents.FirstOrDefault(e => e.DeviceEvent.Equals(oldSelection.Event)) == null)
                    {
                        selectedEvents.Add(oldSelection);
                    }
                    else if (message.IsRoleChanged == false && message.OldId != message.NewId)
                    {
                        var oldEvent = allEvents.FirstOrDefault(e =>
                            e.DeviceEvent.EventNumber == message.OldId && e.DeviceEvent.EventType == oldSelection.Event.EventType);
                        var newEvent = allEvents.FirstOrDefault(e =>
                            e.DeviceEvent.EventNumber == message.NewId && e.DeviceEvent.EventType == oldSelection.Event.EventType);
                        if (newEvent != null && oldSelection.Event.EventNumber == message.OldId)
                        {
                            var newSelection = new TransmitterSmsNotificationModel.SelectedEventModel
                                { Event = newEvent.DeviceEvent, Message = oldSelection.Message };
                            selectedEvents.Add(newSelection);
                        }
                        else if (oldEvent != null)
                        {
                            selectedEvents.Add(oldSelection);
                        }
                    }
                }

                smsNotification.SelectedEvents = selectedEvents;
            }
        }

        /// <summary>
        /// Visits subgroups first and then the group's own events, so the list is in depth-first
        /// order. Only events flagged for SMS notification and belonging to the output or zone
        /// group are added.
        /// </summary>
        private void GetAllLinesNotificationEvents(MonitoringEventGroupModel monitoringEventGroup,
            ref List<MonitoringEventModelBase> allEvents)
        {
            foreach (var subGroup in monitoringEventGroup.SubGroups)
            {
                GetAllLinesNotificationEvents(subGroup, ref allEvents);
            }

            foreach (var eventModel in monitoringEventGroup.MonitoringEvents)
            {
                if (eventModel.IsSmsNotificationEvent)
                {
                    switch (eventModel.MonitoringGroupType)
                    {
                        case MonitoringGroupType.Output:
                        case MonitoringGroupType.Zone:
                            allEvents.Add(eventModel);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// InitWith loads the existing notification into the dialog before navigation, and the
        /// message list is passed as the parameter, as when adding. Events, phone number and test
        /// message are copied onto the existing instance. The delay follows the same shared rule as
        /// in AddSmsNotificationCommand.
        /// </summary>
        public async void EditSmsNotificationCommand(object element)
        {
            if (!(element is TransmitterSmsNotificationModel editingItem))
            {
                return;
            }

            var editingItemIndex = SmsNotifications.IndexOf(editingItem);

            var viewModel = Mvx.IoCProvider.IoCConstruct<AddTransmitterSmsNotificationDialogViewModel>();
            viewModel.Title = Resource.EditSmsNotification;
            viewModel.InitWith(SmsNotifications[editingItemIndex]);

            var result =
                await _navigationService
                    .Navigate<IList<SmsCustomMessageModel>, TransmitterSmsNotificationModel>(viewModel,
                        SmsMessagesCustom);

            if (result == null)
            {
                return;
            }

            SmsNotifications[editingItemIndex].SelectedEvents = result.SelectedEvents;
            SmsNotifications[editingItemIndex].PhoneNumber = result.PhoneNumber;
            SmsNotifications[editingItemIndex].TestMessage = result.TestMessage;

            if (result.TestMessageDelay != 0)
            {
                foreach (var notification in SmsNotifications)
                {
                    notification.TestMessageDelay = result.TestMessageDelay;
                }
            }
        }

        #endregion

        #region Init

        /// <summary>
        /// Order matters here. _monitoringHelper must exist before the status tree is built,
        /// because the tree takes event names from it. Custom messages must be loaded before status
        /// messages and notifications, because both resolve 1-based message indexes against
        /// SmsMessagesCustom.
        /// </summary>
        private void Initialize(NewConfigurationMessage message)
        {
            _monitoringHelper = new MonitoringHelper(_context.ObservableDevice);
            IsInstallerMode = _context.CurrentContext.AuthorizationType == AuthorizationType.Installer;
            InitializeValidityPeriodGroup(message);
            InitializeLimitsGroup(message);
            InitializeAuthorizedNumbers(message);
            InitializeSmsForward(message);
            InitializeCustomMessages(message);
            InitializeStatusMessages(message);
            InitializeSmsNotifications(message);
        }

        /// <summary>
        /// Each period is read as an unsigned number and matched against the numeric value of each
        /// SmsPeriodType. When no value matches, FirstOrDefault leaves the combo box with a null
        /// selection, and UpdateContextValidityPeriodGroup then skips writing that period.
        /// </summary>
        private void InitializeValidityPeriodGroup(NewConfigurationMessage message)
        {
            var config = _context.CurrentContext.Config;

            var cycleTestSentToServerPeriod =
                _memoryMapService.GetParam<TransmitterSmsPeriodCyclicTestsSendToServer>(config).Value.ToUInt();
            _testsSentToServerPeriodically.SelectedItem = _testsSentToServerPeriodically.ComboBoxItems
                .FirstOrDefault(e => (uint)(SmsPeriodType)e == cycleTestSentToServerPeriod);

            var eventsSentToServerPeriod = _memoryMapService.GetParam<TransmitterSmsPeriodEventsSentToServer>(config).Value.ToUInt();
            _eventsSentToServerPeriod.SelectedItem = _eventsSentToServerPeriod.ComboBoxItems
                .FirstOrDefault(e => (uint)(SmsPeriodType)e == eventsSentToServerPeriod);

            var eventsSentToUserPeriod = _memoryMapService.GetParam<TransmitterSmsPeriodEventsSentToUser>(config).Value.ToUInt();
            _eventsSentToUserPeriod.SelectedItem = _eventsSentToUserPeriod.ComboBoxItems
                .FirstOrDefault(e => (uint)(SmsPeriodType)e == eventsSentToUserPeriod);

            var commandAnswersPeriod = _memoryMapService.GetParam<TransmitterSmsPeriodCommandAnswers>(config).Value.ToUInt();
            _answersForSMSCommandsPeriod.SelectedItem = _answersForSMSCommandsPeriod.ComboBoxItems
                .FirstOrDefault(e => (uint)(SmsPeriodType)e == commandAnswersPeriod);
        }

        /// <summary>
        /// The counter-reset value is stored in 10 ms units and shown in minutes. A stored 0 means
        /// limits are off, and that decides the Active check.
        /// </summary>
        private void InitializeLimitsGroup(NewConfigurationMessage message)
        {
            var config = _context.CurrentContext.Config;

            var maxQuantity = _memoryMapService.GetParam<TransmitterSmsLimitsMaxQuantity>(config).Value;
            _maxQuantity.Value = maxQuantity == 0 ? TransmitterSmsLimitsMaxQuantity.Default : maxQuantity;

            var counterResetMinutes = _memoryMapService.GetParam<TransmitterSmsLimitsCounterReset>(config).Value.TenMilisecondsToMinutes();
            _isLimits.Checked = counterResetMinutes > 0;

            // While limits are off, the picker shows the parameter's default rather than 0, so
            // switching limits on starts from a usable time.
            if (counterResetMinutes == 0)
            {
                counterResetMinutes = TransmitterSmsLimitsCounterReset.Default.TenMilisecondsToMinutes();
            }
            _counterReset.LoadValueFrom(counterResetMinutes);

            // Called on each load, which is safe because AddActions replaces rather than adds the
            // handler.
            AddActions();

            // The four flags come from one options object, which UpdateContextLimitsGroups reads,
            // changes and writes back.
            var globalSmsOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
            _isCyclicTestsSendToServer.Checked = globalSmsOptions.IsCyclicTestsSendToServer;
            _isEventsSentToServer.Checked = globalSmsOptions.IsEventsSentToServer;
            _isEventsSentToUser.Checked = globalSmsOptions.IsEventsSentToUser;
            _isAnswersForSMSCommands.Checked = globalSmsOptions.IsCommandAnswers;
        }

        /// <summary>
        /// The mode is inferred from the stored list: an empty list means accept from anyone, and
        /// any entries mean selected numbers. When the DoNotAcceptValue marker is met, the mode
        /// becomes DoNotAccept and loading stops, so any numbers before the marker stay in the
        /// list. Example: [A, marker] leaves A listed with the DoNotAccept mode.
        /// </summary>
        private void InitializeAuthorizedNumbers(NewConfigurationMessage message)
        {
            var config = _context.CurrentContext.Config;
            AuthorizedPhoneNumbers.Clear();
            var authorizedNumbers =
                _memoryMapService.GetDtaParam<TransmitterSmsAuthorizedNumbers>(config);

            _restrictionKind.SelectedItem = authorizedNumbers.Messages.Count > 0
                ? RestrictionKind.FromSelectedNumbers
                : RestrictionKind.FromAnyone;

            foreach (var number in authorizedNumbers.Messages)
            {
                if (number == TransmitterSmsAuthorizedNumbers.DoNotAcceptValue)
                {
                    _restrictionKind.SelectedItem = RestrictionKind.DoNotAccept;
                    return;
                }

                AuthorizedPhoneNumbers.Add(new AuthorizedPhoneNumberModel { PhoneNumber = number });
            }
        }

        /// <summary>
        /// Forwards are stored as a flat number list plus index pairs into it. Example: numbers
        /// [S0, R0, S1, R1] with pairs (0,1) and (2,3) produce two forwards.
        /// UpdateContextSmsForwards writes this same layout.
        /// </summary>
        private void InitializeSmsForward(NewConfigurationMessage message)
        {
            var config = _context.CurrentContext.Config;
            SmsForwards.Clear();
            var phones = _memoryMapService.GetDtaParam<TransmitterSmsForwardNumbers>(config);
            var from = _memoryMapService.GetDtaParam<TransmitterSmsForwardPairs>(config);
            foreach (var (item1, item2) in from.Pairs)
            {
                SmsForwards.Add(new SmsForwardModel
                {
                    Sender = phones.Messages[item1],
                    Recipient = phones.Messages[item2]
                });
            }
        }

        /// <summary>
        /// Entry 0 of the device message list is the empty placeholder that
        /// UpdateContextCustomMessages writes, so it is skipped. The message at list position k
        /// then has device index k+1.
        /// </summary>
        private void InitializeCustomMessages(NewConfigurationMessage message)
        {
            foreach (var smsMessage in _context.TransmitterObservableDevice.Messages.Skip(1))
            {
                SmsMessagesCustom.Add(new SmsCustomMessageModel { Message = smsMessage });
            }
        }

        /// <summary>
        /// After the tree is built, parent summaries are refreshed only for the combo boxes that
        /// start with a message selected.
        /// </summary>
        private void InitializeStatusMessages(NewConfigurationMessage message)
        {
            _comboBoxesWithActions.Clear();
            foreach (var eventGroup in _context.ObservableDevice.MonitoringEventGroups)
            {
                AddSubGroupsAndEvents(StatusMessagesGroup, eventGroup);
            }

            foreach (var comboBox in _comboBoxesWithActions)
            {
                UpdateParentExtraInfo(comboBox);
            }
        }

        /// <summary>
        /// Builds one expander per event group, with a combo box for each transmitter status event,
        /// and recurses into subgroups. Each combo box offers [None, message 1, message 2, …], so a
        /// stored StatusMessageIndex is used directly as the combo-box index. The expander is
        /// attached to its parent only if it has items, nested expanders included, so branches
        /// without status events disappear.
        /// </summary>
        private void AddSubGroupsAndEvents(ListItemModel mainGroup, MonitoringEventGroupModel eventGroup)
        {
            var groupModel = new GroupExpanderListItemModel
            {
                Id = eventGroup.Id,
                Text = eventGroup.Name,
                IsVisible = true,
                IsVisibleExpanded = true,
                Info = eventGroup.DescriptionForStatus,
                Parent = mainGroup
            };

            foreach (var monitoring in eventGroup.MonitoringEvents)
            {
                if (monitoring is TransmitterMonitoringEventModel transmitterMonitoringEventModel)
                {
                    if (transmitterMonitoringEventModel.IsStatusEvent)
                    {
                        var text = _monitoringHelper.GetMonitoringEventControlName(monitoring, false, out _);
                        var smsEventComboBox = new ComboBoxMonitoringItemModel
                        {
                            Id = monitoring.DeviceEvent.Id,
                            Text = text,
                            ExtraData = monitoring,
                            Parent = groupModel,
                            ComboBoxItems = new List<object> { Resource.None }
                        };

                        foreach (var smsMessageModel in SmsMessagesCustom)
                        {
                            smsEventComboBox.ComboBoxItems.Add(smsMessageModel);
                        }

                        // Receives the combo box itself and refreshes the summary shown on its
                        // parent expanders.
                        smsEventComboBox.ChangeStateActionWithCaller += UpdateParentExtraInfo;
                        // Runs after a selection changes. If the new selection pushes the status
                        // byte total past the device budget, it shows an alert and restores the
                        // previous selection, after clearing the items and setting them again as a
                        // fresh list. Otherwise only the status header is refreshed.
                        smsEventComboBox.ChangeStateAction += () =>
                        {
                            if (!noCombosChangeAction && GetStatusTotalLength() > _context.ObservableDevice.Counts.SmsStatusMessagesTotal)
                            {
                                _messenger.Publish(new BrabeTia.MvvmApp.Messages.SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.SmsStatusLengthExceeded)));
                                var oldValue = smsEventComboBox.LastSelectedItem;

                                var oldItems = smsEventComboBox.ComboBoxItems.ToArray();
                                smsEventComboBox.ClearComboBoxItems();
                                smsEventComboBox.ComboBoxItems = oldItems.ToList();
                                smsEventComboBox.SelectedItem = oldValue;
                                return;
                            }
                            RaisePropertyChanged(() => SmsStatusCustomHeaderText);
                        };
                        // Example: a StatusMessageIndex of 2 selects the second custom message,
                        // and 0 selects None.
                        smsEventComboBox.SelectedItem = smsEventComboBox.ComboBoxItems[transmitterMonitoringEventModel.StatusMessageIndex];
                        groupModel.Items.Add(smsEventComboBox);
                        // Only combo boxes with a message selected are recorded, so
                        // InitializeStatusMessages refreshes the summaries that need it.
                        if (smsEventComboBox.SelectedIndex > 0)
                        {
                            _comboBoxesWithActions.Add(smsEventComboBox);
                        }
                    }
                }
            }

            foreach (var subGroup in eventGroup.SubGroups)
            {
                AddSubGroupsAndEvents(groupModel, subGroup);
            }

            if (groupModel.Items.Count > 0)
            {
                mainGroup.Items.Add(groupModel);
            }
        }

        /// <summary>
        /// Passes the helper a test that counts a combo box as set whenever its selection is not
        /// index 0, the None entry.
        /// </summary>
        private void UpdateParentExtraInfo(ListItemModel sender)
        {
            WindowHelper.Expander.UpdateParentExtraInfo(sender, (cb) => cb.SelectedIndex != 0);
        }

        /// <summary>
        /// Creates one notification per stored phone number. An event is selected for a phone when
        /// its SmsNotifications hold an entry with that phone's index, and its 1-based MessageIndex
        /// picks the custom message. Entries with index 0 or out of range are skipped. Test
        /// messages are paired with phone numbers by position. The shared delay is converted from
        /// 10 ms units to seconds and given to every notification.
        /// </summary>
        private void InitializeSmsNotifications(NewConfigurationMessage message)
        {
            var observableDevice = _context.TransmitterObservableDevice;

            var testPeriodTenMs =
                _memoryMapService.GetParam<TransmitterSmsTestMessagePeriod>(_context.CurrentContext.Config).Value;
            var testMessageDelay = testPeriodTenMs.TenMilisecondsToSeconds();

            var i = 0;
            foreach (var phoneNumber in observableDevice.PhoneNumbers)
            {
                // IndexOf returns the first equal entry, so two equal phone numbers both use the
                // first one's index.
                var phoneNumberIndex = observableDevice.PhoneNumbers.IndexOf(phoneNumber);
                var selectedEvents = new List<TransmitterSmsNotificationModel.SelectedEventModel>();
                foreach (var monitoringEvent in (_context.CurrentContext as ITransmitterDevice).MonitoringEvents.Events)
                {
                    // Each event is expected to hold at most one entry per phone index, because
                    // SingleOrDefault throws when there are more.
                    var comboBoxVal = monitoringEvent.SmsNotifications.SingleOrDefault(e => e.PhoneNumberIndex == phoneNumberIndex);
                    if (comboBoxVal != null)
                    {
                        // Example: a MessageIndex of 1 gives position 0, the first custom message.
                        // A MessageIndex of 0 gives -1 and is skipped.
                        var msgIndex = comboBoxVal.MessageIndex - 1;
                        if (msgIndex >= 0 && msgIndex < SmsMessagesCustom.Count)
                        {
                            selectedEvents.Add(new TransmitterSmsNotificationModel.SelectedEventModel
                            {
                                Event = new MonitoringEventBase(monitoringEvent.EventType, monitoringEvent.Number),
                                Message = SmsMessagesCustom[msgIndex]
                            });
                        }
                    }
                }

                var testMessage = string.Empty;
                if (i < observableDevice.SmsTestMessages.Count)
                {
                    var index = observableDevice.SmsTestMessages[i].MessageIndex;
                    // An index of 0 means no test message. An index above the message count, such
                    // as 3 with two messages, also leaves the text empty.
                    if (index > 0 && SmsMessagesCustom.Count >= index)
                    {
                        testMessage = SmsMessagesCustom[index - 1].Message;
                    }
                }

                i++;
                SmsNotifications.Add(new TransmitterSmsNotificationModel
                {
                    PhoneNumber = phoneNumber,
                    SelectedEvents = selectedEvents,
                    TestMessageDelay = testMessageDelay,
                    TestMessage = testMessage
                });
            }
        }

        /// <summary>
        /// Line names and visibility are refreshed only for devices with bidirectional IO, where a
        /// line can act as input or output. UpdateContext also calls this before saving, so hidden
        /// lines lose their selection before the status indexes are written.
        /// </summary>
        public override void ViewAppearing()
        {
            base.ViewAppearing();

            if (_context.CurrentContext.Properties.Support.BidirectionalIO)
            {
                foreach (var item in StatusMessagesGroup.Items)
                {
                    UpdateInputOutputVisibility(item);
                }
            }
        }

        /// <summary>
        /// Walks the status tree and updates only zone and output combo boxes. A line that is now
        /// hidden has its selection reset to the first item, None, so it is saved as index 0.
        /// </summary>
        private void UpdateInputOutputVisibility(ListItemModel item)
        {
            foreach (var subItem in item.Items)
            {
                if (subItem is ComboBoxListItemModel comboBox)
                {
                    if (comboBox.ExtraData is TransmitterMonitoringEventModel model)
                    {
                        if (model.MonitoringGroupType == MonitoringGroupType.Output ||
                            model.MonitoringGroupType == MonitoringGroupType.Zone)
                        {
                            var text = _monitoringHelper.GetMonitoringEventControlName(model, false, out var visible);
                            subItem.Text = text;
                            subItem.IsVisibleExpanded = subItem.IsVisible = visible;
                            if (!visible && comboBox.SelectedIndex > 0)
                            {
                                comboBox.SelectedItem = comboBox.ComboBoxItems.First();
                            }
                        }
                    }
                }
                else if (subItem is GroupExpanderListItemModel)
                {
                    UpdateInputOutputVisibility(subItem);
                }
            }
        }

        /// <summary>
        /// Collects the zone and output combo boxes from the whole subtree, depth-first.
        /// </summary>
        private IList<ComboBoxListItemModel> GetAllLineComboBoxes(ListItemModel item)
        {
            var result = new List<ComboBoxListItemModel>();
            foreach (var subItem in item.Items)
            {
                if (subItem is ComboBoxListItemModel comboBox)
                {
                    if (comboBox.ExtraData is TransmitterMonitoringEventModel model)
                    {
                        if (model.MonitoringGroupType == MonitoringGroupType.Output ||
                            model.MonitoringGroupType == MonitoringGroupType.Zone)
                        {
                            result.Add(comboBox);
                        }
                    }
                }
                else if (subItem is GroupExpanderListItemModel)
                {
                    foreach (var cb in GetAllLineComboBoxes(subItem))
                    {
                        result.Add(cb);
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Works on every zone and output combo box in the status tree, narrowed to the group type
        /// of the line's current role. On a role change the combo boxes of the line's event, whose
        /// number is Id + 1 (Id 2 gives event 3), are reset to None. On a renumbering, selections
        /// move from the old event number to the new one. Notifications are updated last by the
        /// same rules.
        /// </summary>
        private void TransmitterLinesChanged(TransmitterLinesChangedMessage message)
        {
            var comboBoxes = new List<ComboBoxListItemModel>();

            foreach (var subItem in StatusMessagesGroup.Items)
            {
                comboBoxes = comboBoxes.Concat(GetAllLineComboBoxes(subItem)).ToList();
            }

            if (message.IsRoleChanged)
            {
                var usedGroup = message.ViewModel.LineRoleIsOutput
                    ? MonitoringGroupType.Output
                    : MonitoringGroupType.Zone;

                comboBoxes = comboBoxes.Where(c =>
                    ((TransmitterMonitoringEventModel) c.ExtraData).MonitoringGroupType == usedGroup).ToList();

                foreach (var comboBox in comboBoxes.Where(c =>
                    ((TransmitterMonitoringEventModel) c.ExtraData).DeviceEvent.EventNumber ==
                    message.ViewModel.Id + 1))
                {
                    comboBox.SelectedItem = comboBox.ComboBoxItems.First();
                }
            }
            else
            {
                if (message.OldId != message.NewId)
                {
                    // With no role change, the line's current role picks its own group, as above.
                    var usedGroup = message.ViewModel.LineRoleIsOutput
                        ? MonitoringGroupType.Output
                        : MonitoringGroupType.Zone;

                    comboBoxes = comboBoxes.Where(c =>
                        ((TransmitterMonitoringEventModel) c.ExtraData).MonitoringGroupType == usedGroup).ToList();

                    var oldComboboxes = comboBoxes.Where(c =>
                        ((TransmitterMonitoringEventModel) c.ExtraData).DeviceEvent.EventNumber == message.OldId)
                        .ToArray();
                    
                    var newComboboxes = comboBoxes.Where(c =>
                        ((TransmitterMonitoringEventModel) c.ExtraData).DeviceEvent.EventNumber == message.NewId)
                        .ToArray();

                    // Old and new combo boxes are paired by their order within the filtered lists.
                    // Because the item lists hold objects, == compares references. Both lists are
                    // built from the same SmsCustomMessageModel instances, so a selected message
                    // is found; if nothing matches, FirstOrDefault leaves the new combo box with
                    // null. Each old combo box is then reset to None.
                    for (var i = 0; i < newComboboxes.Length; i++)
                    {
                        var oldValue = oldComboboxes[i].SelectedItem;
                        newComboboxes[i].SelectedItem = newComboboxes[i].ComboBoxItems.FirstOrDefault(o => o == oldValue);
                        oldComboboxes[i].SelectedItem = oldComboboxes[i].ComboBoxItems.First();
                    }
                }
            }

            // Notifications are updated after the status combo boxes. The same message drives both
            // sets of changes.
            UpdateSmsNotificationLines(message);
        }

        #endregion

        #region UpdateContext

        /// <summary>
        /// Devices that are not transmitters are ignored. ViewAppearing runs first so that hidden
        /// line selections are cleared before anything is written. The validates flag is passed on
        /// to each section writer.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            if (!(device is ITransmitterDevice transmitterDevice))
            {
                return;
            }

            ViewAppearing();

            UpdateContextValidityPeriodGroup(transmitterDevice, validates);
            UpdateContextLimitsGroups(transmitterDevice, validates);
            UpdateContextSmsForwards(transmitterDevice, validates);
            UpdateContextAuthorizedNumbers(transmitterDevice, validates);
            UpdateContextCustomMessages(transmitterDevice, validates);
            UpdateContextSmsNotifications(transmitterDevice, validates);
            UpdateContextStatusMessages(transmitterDevice, validates);

            _logger.Info($"{this} updated context");
        }

        /// <summary>
        /// The device-side phone list, test messages and per-event notification entries are all
        /// cleared and then rebuilt from the view models. A notification's position becomes its
        /// phone index, and a message's 1-based position becomes its message index. Example: the
        /// second notification selecting the third message gives PhoneNumberIndex 1 and
        /// MessageIndex 3.
        /// </summary>
        private void UpdateContextSmsNotifications(ITransmitterDevice device, bool validates)
        {
            var observableDevice = _context.TransmitterObservableDevice;
            observableDevice.PhoneNumbers.Clear();
            observableDevice.SmsTestMessages.Clear();
            ClearEventNotificationModels();

            foreach (var smsNotification in SmsNotifications)
            {
                observableDevice.PhoneNumbers.Add(smsNotification.PhoneNumber);

                foreach (var notification in smsNotification.SelectedEvents)
                {
                    GetEventModel(notification.Event).SmsNotifications.Add(
                        new TransmitterEventSmsNotification
                        {
                            MessageIndex = (short)(SmsMessagesCustom.IndexOf(notification.Message) + 1),
                            PhoneNumberIndex = (short)SmsNotifications.IndexOf(smsNotification)
                        });
                }

                // Test messages are looked up by text. An empty text gives 0, and a text not found
                // gives -1 + 1, which is also 0.
                var testMessageIndex = smsNotification.TestMessage == string.Empty ? 0 :
                    SmsMessagesCustom.Select(m => m.Message).ToList().IndexOf(smsNotification.TestMessage) + 1;
                observableDevice.SmsTestMessages.Add(new TransmitterEventSmsNotification
                {
                    MessageIndex = (short)testMessageIndex,
                    PhoneNumberIndex = (short)SmsNotifications.IndexOf(smsNotification)
                });
            }

            // Only the first notification's delay is written, because adding or editing copies a
            // non-zero delay to all of them. With no notifications the parameter's default is
            // stored.
            long delay = SmsNotifications.Count > 0
                ? SmsNotifications[0].TestMessageDelay.SecondsToTenMiliseconds()
                : TransmitterSmsTestMessagePeriod.DefaultValue;
            _memoryMapService.SetParam<TransmitterSmsTestMessagePeriod>(device.Config, delay);
        }

        /// <summary>
        /// Empties the SMS notification entries of every transmitter event in all groups and
        /// subgroups, so that the rebuild in UpdateContextSmsNotifications starts from nothing.
        /// </summary>
        private void ClearEventNotificationModels()
        {
            foreach (var monitoringEventGroup in _context.ObservableDevice.MonitoringEventGroups)
            {
                ClearEventNotificationModels(monitoringEventGroup);
            }
        }

        private void ClearEventNotificationModels(MonitoringEventGroupModel group)
        {
            foreach (var eventModel in group.MonitoringEvents)
            {
                if (eventModel is TransmitterMonitoringEventModel transmitterMonitoringEventModel)
                {
                    transmitterMonitoringEventModel.SmsNotifications.Clear();
                }
            }

            foreach (var subGroup in group.SubGroups)
            {
                ClearEventNotificationModels(subGroup);
            }
        }

        /// <summary>
        /// Searches every group depth-first and returns the first event model whose DeviceEvent
        /// equals ev. It returns null when no match is a transmitter event model.
        /// </summary>
        public TransmitterMonitoringEventModel GetEventModel(MonitoringEventBase ev)
        {
            foreach (var monitoringEventGroup in _context.ObservableDevice.MonitoringEventGroups)
            {
                var result = GetEventModel(ev, monitoringEventGroup);
                if (result != null)
                {
                    return result;
                }
            }

            return null;
        }

        /// <summary>
        /// Checks the group's own events before its subgroups. A matching model that is not a
        /// transmitter model yields null from the as cast, and the search then goes on in the next
        /// group.
        /// </summary>
        private TransmitterMonitoringEventModel GetEventModel(MonitoringEventBase ev, MonitoringEventGroupModel group)
        {
            foreach (var model in group.MonitoringEvents)
            {
                if (ev.Equals(model.DeviceEvent))
                {
                    return model as TransmitterMonitoringEventModel;
                }
            }

            foreach (var subGroup in group.SubGroups)
            {
                var result = GetEventModel(ev, subGroup);
                if (result != null)
                {
                    return result;
                }
            }

            return null;
        }

        /// <summary>
        /// The leading empty entry is a placeholder, so device index k maps to list position k-1,
        /// index 0 stays free to mean no message, and InitializeCustomMessages can skip it on load.
        /// </summary>
        private void UpdateContextCustomMessages(ITransmitterDevice device, bool validates)
        {
            _context.TransmitterObservableDevice.Messages.Clear();
            _context.TransmitterObservableDevice.Messages.Add(string.Empty);

            foreach (var smsMessage in SmsMessagesCustom)
            {
                _context.TransmitterObservableDevice.Messages.Add(smsMessage.Message);
            }
        }

        /// <summary>
        /// Walks the status tree and stores each combo box's choice in its event model.
        /// </summary>
        private void UpdateContextStatusMessages(IDevice device, bool validates)
        {
            foreach (var item in StatusMessagesGroup.Items)
            {
                UpdateContextStatusSubGroupMessages(item);
            }
        }

        private void UpdateContextStatusSubGroupMessages(ListItemModel item)
        {
            foreach (var subItem in item.Items)
            {
                if (subItem is ComboBoxListItemModel comboBox)
                {
                    if (comboBox.ExtraData is TransmitterMonitoringEventModel model)
                    {
                        // Example: choosing the second custom message stores 2, and choosing None
                        // stores 0. This is the same index AddSubGroupsAndEvents uses to restore
                        // the selection.
                        model.StatusMessageIndex = (short)(comboBox.SelectedItem is SmsCustomMessageModel selectedMessage
                            ? SmsMessagesCustom.IndexOf(selectedMessage) + 1
                            : 0);
                    }
                }
                else if (subItem is GroupExpanderListItemModel)
                {
                    UpdateContextStatusSubGroupMessages(subItem);
                }
            }
        }

        /// <summary>
        /// Each period is written as the decimal string of the enum's numeric value, the same
        /// number InitializeValidityPeriodGroup matches on load.
        /// </summary>
        private void UpdateContextValidityPeriodGroup(IDevice device, bool validates)
        {
            var config = device.Config;

            // SelectedItem is unboxed to int, so a null selection leaves the stored period as it is.
            if (_testsSentToServerPeriodically.SelectedItem != null)
                _memoryMapService.SetParam<TransmitterSmsPeriodCyclicTestsSendToServer>(config, ((int) _testsSentToServerPeriodically.SelectedItem).ToString());
            if (_eventsSentToServerPeriod.SelectedItem != null)
                _memoryMapService.SetParam<TransmitterSmsPeriodEventsSentToServer>(config, ((int)_eventsSentToServerPeriod.SelectedItem).ToString());
            if (_eventsSentToUserPeriod.SelectedItem != null)
                _memoryMapService.SetParam<TransmitterSmsPeriodEventsSentToUser>(config, ((int)_eventsSentToUserPeriod.SelectedItem).ToString());
            if (_answersForSMSCommandsPeriod.SelectedItem != null)
                _memoryMapService.SetParam<TransmitterSmsPeriodCommandAnswers>(config, ((int)_answersForSMSCommandsPeriod.SelectedItem).ToString());
        }

        /// <summary>
        /// The maximum quantity is written unchanged from the slider, so after a load it is never
        /// 0.
        /// </summary>
        private void UpdateContextLimitsGroups(IDevice device, bool validates)
        {
            var config = device.Config;

            _memoryMapService.SetParam<TransmitterSmsLimitsMaxQuantity>(config, (uint)_maxQuantity.Value);

            var counterReset = _counterReset.SelectedValueInCustomValueType.Value;
            // Written back in 10 ms units, as it is read. The picker is hidden while limits are
            // off and then reads 0, so limits being turned off are written as 0.
            _memoryMapService.SetParam<TransmitterSmsLimitsCounterReset>(config, (uint)counterReset.MinutesToTenMiliseconds());

            // The options object is read, the four flags are changed on it, and it is written
            // back, so whatever else it holds is written as it was read.
            var globalSmsOptions = _memoryMapService.GetParam<TransmitterGlobalOptions>(config);
            globalSmsOptions.IsCyclicTestsSendToServer = _isCyclicTestsSendToServer.Checked;
            globalSmsOptions.IsEventsSentToServer = _isEventsSentToServer.Checked;
            globalSmsOptions.IsEventsSentToUser = _isEventsSentToUser.Checked;
            globalSmsOptions.IsCommandAnswers = _isAnswersForSMSCommands.Checked;
            _memoryMapService.SetParam(config, globalSmsOptions);
        }

        /// <summary>
        /// The flat number list and the pair list are rebuilt from scratch. Example: two forwards
        /// give numbers [S0, R0, S1, R1] with pairs (0,1) and (2,3), the layout
        /// InitializeSmsForward reads.
        /// </summary>
        private void UpdateContextSmsForwards(IDevice device, bool validates)
        {
            var config = device.Config;
            var phones = _memoryMapService.GetDtaParam<TransmitterSmsForwardNumbers>(config);
            var from = _memoryMapService.GetDtaParam<TransmitterSmsForwardPairs>(config);

            var messages = phones.Messages;
            var pairs = from.Pairs;

            messages.Clear();
            pairs.Clear();

            foreach (var model in SmsForwards)
            {
                // The pair is added before the two numbers, so messages.Count still points at the
                // slot the sender is about to take.
                pairs.Add((sender: (short)messages.Count, recipient: (short)(messages.Count + 1)));
                messages.Add(model.Sender);
                messages.Add(model.Recipient);
            }

            _memoryMapService.SetDtaParam(config, phones);
            _memoryMapService.SetDtaParam(config, from);
        }

        /// <summary>
        /// The stored list is emptied and rewritten according to the restriction mode, then saved.
        /// </summary>
        private void UpdateContextAuthorizedNumbers(IDevice device, bool validates)
        {
            var config = device.Config;
            var authorizedNumbers = _memoryMapService.GetDtaParam<TransmitterSmsAuthorizedNumbers>(config);

            authorizedNumbers.Messages.Clear();

            // Deny is stored as the single DoNotAcceptValue marker and any listed numbers are
            // dropped. Only the selected-numbers mode writes the list; accept from all leaves it
            // empty, which is how it is read back.
            if ((RestrictionKind)_restrictionKind.SelectedItem == RestrictionKind.DoNotAccept)
            {
                authorizedNumbers.Messages.Add(TransmitterSmsAuthorizedNumbers.DoNotAcceptValue);
            }
            else if ((RestrictionKind)_restrictionKind.SelectedItem == RestrictionKind.FromSelectedNumbers)
            {
                foreach (var number in AuthorizedPhoneNumbers)
                {
                    authorizedNumbers.Messages.Add(number.PhoneNumber);
                }
            }

            _memoryMapService.SetDtaParam(config, authorizedNumbers);
        }

        /// <summary>
        /// Flattens an expander tree into the combo boxes it holds, at any depth.
        /// </summary>
        private IList<ComboBoxListItemModel> GetComboBoxes(GroupExpanderListItemModel group)
        {
            var result = new List<ComboBoxListItemModel>();
            GetComboBoxes(group, ref result);
            return result;
        }

        private void GetComboBoxes(GroupExpanderListItemModel group, ref List<ComboBoxListItemModel> result)
        {
            foreach (var item in group.Items)
            {
                if (item is GroupExpanderListItemModel groupExpanderListItemModel)
                {
                    GetComboBoxes(groupExpanderListItemModel, ref result);
                }
                else if (item is ComboBoxListItemModel comboBoxListItemModel)
                {
                    result.Add(comboBoxListItemModel);
                }
            }
        }

        /// <summary>
        /// Rebuilds every status combo box from the current custom messages, keeping index 0 (the
        /// "none" entry) and the user's selection. When removedIndexes is given (1-based positions
        /// of deleted messages), the selection is shifted down by the number of deleted entries at
        /// or before it. Example: selected index 4, removed {2, 3} gives new index 2. A removed
        /// selection or an out-of-range result falls back to 0.
        /// </summary>
        private void UpdateComboBoxItems(IEnumerable<int> removedIndexes = null)
        {
            // Only top-level expanders are visited, which holds every status combo box because
            // AddSubGroupsAndEvents attaches each event group as an expander.
            foreach (var item in StatusMessagesGroup.Items.OfType<GroupExpanderListItemModel>())
            {
                foreach (var comboBoxListItemModel in GetComboBoxes(item))
                {
                    // Index 0 is the None entry, and index k is the k-th custom message before the
                    // rebuild.
                    var selectedIndex = comboBoxListItemModel.ComboBoxItems.IndexOf(comboBoxListItemModel.SelectedItemObservable);
                    var numberOfDeleted = removedIndexes == null
                        ? 0
                        : removedIndexes.Count(i => i <= selectedIndex);

                    // The first item (None) is kept, and the rest are replaced by the current
                    // messages in order.
                    comboBoxListItemModel.ComboBoxItems = comboBoxListItemModel.ComboBoxItems.Take(1).Concat(SmsMessagesCustom).ToList();
                    var newItem = removedIndexes?.Contains(selectedIndex) != true &&
                                  (selectedIndex - numberOfDeleted) >= 0 &&
                                  (selectedIndex - numberOfDeleted) < comboBoxListItemModel.ComboBoxItems.Count
                        ? selectedIndex - numberOfDeleted
                        : 0;
                    comboBoxListItemModel.SelectedItem = comboBoxListItemModel.ComboBoxItems[newItem];
                }
            }
        }

        #endregion
    }
}
