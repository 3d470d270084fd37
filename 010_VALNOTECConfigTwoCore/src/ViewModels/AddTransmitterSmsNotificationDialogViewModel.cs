/*
 * Edits one SMS notification target: a phone number, an optional test message with a repeat
 * period, and a choice of custom message for each monitoring event that supports SMS. Prepare
 * builds a tree of expander groups from the device's monitoring event groups. Each qualifying
 * event becomes a combo box offering None followed by the given messages. InitWith stores an
 * existing notification in _basedOn and the test message in ExtraData, and Prepare reads both when
 * it restores selections. So InitWith has to run before Prepare for those values to appear.
 * AddCommand walks the tree and closes the dialog with a new TransmitterSmsNotificationModel.
 */
using System.Threading.Tasks;
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using Domain = GaltaLio.Domain;
using VALNOTEC.Config.Two.Core.Models;
using Models = GaltaLio.Models;
using static GaltaLio.Models.TimeValue;
using Observable = VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Utils;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
	public class AddTransmitterSmsNotificationDialogViewModel : BaseDialogViewModel<IList<SmsCustomMessageModel>, Observable.TransmitterSmsNotificationModel>
	{
		private IList<ListItemModel> _phoneNumberGroup;
		private IList<ListItemModel> _eventsGroup;
		private bool _isValid;

        public string AddButtonText { get; set; }

		public IList<ListItemModel> PhoneNumberGroup
		{
			get => _phoneNumberGroup;
			set => SetProperty(ref _phoneNumberGroup, value);
		}
		public IList<ListItemModel> EventsGroup
		{
			get => _eventsGroup;
			set => SetProperty(ref _eventsGroup, value);
		}
		public bool IsValid
		{
			get => _isValid;
			set => SetProperty(ref _isValid, value);
		}

		private readonly PhoneNumberListItemModel _phoneNumber;
		private readonly ComboBoxListItemModel _notificationTestMessage;
		private readonly ComboBoxTimeItemModel _smsMessageDelay;
		private readonly List<ComboBoxListItemModel> _comboBoxesWithActions;
		private readonly IDataContext _context;

		private Observable.TransmitterSmsNotificationModel _basedOn;
		private MonitoringHelper _monitoringHelper;

		public AddTransmitterSmsNotificationDialogViewModel(IDataContext context)
		{
			_context = context;
			_phoneNumber = new PhoneNumberListItemModel(15)
			{
				Text = Resource.PhoneNumber,
				ErrorMessage = Resource.InvalidDataFormat
			};
			_notificationTestMessage = new ComboBoxListItemModel { Text = Resource.TestMessage };
			// CUSTOM switches to a numeric entry in seconds, limited to 1 through 8,640,000, which
			// is 100 days.
			_smsMessageDelay = new ComboBoxTimeItemModel
			{
				Text = Resource.TestMessagePeriod,
				ComboBoxItems = new List<object>
				{
					GaltaLio.Models.TimeElement.INACTIVE,
					GaltaLio.Models.TimeElement.MIN_10,
					GaltaLio.Models.TimeElement.MIN_30,
					GaltaLio.Models.TimeElement.HOUR_1,
					GaltaLio.Models.TimeElement.HOUR_2,
					GaltaLio.Models.TimeElement.HOUR_4,
					GaltaLio.Models.TimeElement.HOUR_8,
					GaltaLio.Models.TimeElement.HOUR_12,
					GaltaLio.Models.TimeElement.HOUR_24,
					GaltaLio.Models.TimeElement.DAY_7,
					GaltaLio.Models.TimeElement.CUSTOM
				},
				CustomValueSelector = new NumericListItemModel
				{
					Text = Resource.TestMessagePeriod,
					Min = 1,
					Max = 8640000,
					Sufix = Resource.UnitSecondSufix
				},
				CustomValueType = TimeType.SEC
			};
			// Holds the event combo boxes that already had a message selected when the tree was
			// built, so their parent groups can be refreshed once the tree is complete.
			_comboBoxesWithActions = new List<ComboBoxListItemModel>();
			AddButtonText = Resource.Add;
		}

		public override void Prepare(IList<SmsCustomMessageModel> messages)
		{
			_monitoringHelper = new MonitoringHelper(_context.ObservableDevice);

			// Cleared so that a repeated Prepare does not keep boxes from an earlier tree.
			_comboBoxesWithActions.Clear();
			EventsGroup = new List<ListItemModel>();
			foreach (GaltaLio.Models.MonitoringEventGroupModel monitoringEventGroup in _context.ObservableDevice.MonitoringEventGroups)
			{
				GroupExpanderListItemModel groupModel = new GroupExpanderListItemModel
				{
					Id = monitoringEventGroup.Id,
					Text = monitoringEventGroup.Name,
					Info = monitoringEventGroup.DescriptionForNotifications,
				};

				AddSubGroupsAndEvents(groupModel, monitoringEventGroup, messages);

				// A top-level group is shown only if at least one SMS event survived anywhere
				// beneath it.
				if (groupModel.Items.Count > 0)
				{
					EventsGroup.Add(groupModel);
				}
			}
			// This runs after the whole tree exists, so each preselected box can update the extra
			// info of its parent groups.
			foreach (ComboBoxListItemModel box in _comboBoxesWithActions)
			{
				UpdateParentExtraInfo(box);
			}

			// Index 0 is always None, and the remaining entries are plain message strings, unlike
			// the event combos, which hold model objects.
			_notificationTestMessage.ComboBoxItems = new List<object>{	Resource.None };
			foreach (SmsCustomMessageModel message in messages)
			{
				_notificationTestMessage.ComboBoxItems.Add(message.Message);
			}

			// The stored text is applied only now because the item list was just replaced.
			if (_notificationTestMessage.ExtraData != null)
			{
				_notificationTestMessage.SelectedItem = _notificationTestMessage.ExtraData;
			}

			// The delay item is visible only when a real test message is chosen; index 0 means
			// None.
			_smsMessageDelay.IsVisible = _notificationTestMessage.SelectedIndex != 0;
		}

		public void InitWith(Observable.TransmitterSmsNotificationModel parameter)
		{
			_basedOn = parameter;

			_phoneNumber.Value = parameter.PhoneNumber;
			_notificationTestMessage.ExtraData = parameter.TestMessage;
			_smsMessageDelay.LoadValueFrom(TimeType.SEC, parameter.TestMessageDelay, false);

			// Validity is taken straight from the loaded number, so an existing entry with a valid
			// phone number can be saved without further edits.
			IsValid = _phoneNumber.Value.IsPhoneNumber();

			AddButtonText = Resource.Save;
		}

		public override Task Initialize()
		{
			InitializeGroups();
			AddActions();
			return base.Initialize();
		}

		private void InitializeGroups()
		{
			// The delay item is nested under the test-message combo, and its visibility follows
			// that combo's selection.
			_notificationTestMessage.Items = new List<ListItemModel>
			{
				_smsMessageDelay,
			};

			PhoneNumberGroup = new List<ListItemModel>
            {
				_phoneNumber,
				_notificationTestMessage,
            };
		}

		private void AddActions()
		{
			_phoneNumber.ChangeStateAction = () => IsValid = (_phoneNumber.Value.IsPhoneNumber());
			_notificationTestMessage.ChangeStateAction = () => _smsMessageDelay.IsVisible = _notificationTestMessage.SelectedIndex != 0;
		}

		public async void AddCommand()
		{
			List<Observable.TransmitterSmsNotificationModel.SelectedEventModel> selectedEvents = new List<Observable.TransmitterSmsNotificationModel.SelectedEventModel>();
			// Only the top-level groups are visited here; AddSelectedEvents recurses into the
			// nested ones.
			foreach (GroupExpanderListItemModel group in EventsGroup.OfType<GroupExpanderListItemModel>())
			{
				AddSelectedEvents(group, selectedEvents);
			}

			await CloseCommand(new Observable.TransmitterSmsNotificationModel
			{
				PhoneNumber = _phoneNumber.Value,
				SelectedEvents = selectedEvents,
				TestMessage = _notificationTestMessage.SelectedItem.ToString(),
				TestMessageDelay = _smsMessageDelay.SelectedValueInCustomValueType.Value,
			});
		}

		/// <summary>
		/// Depth-first collection: nested groups recurse, and a combo box contributes only when its
		/// selection is a message model, so the None string is skipped.
		/// </summary>
		private void AddSelectedEvents(GroupExpanderListItemModel group, List<Observable.TransmitterSmsNotificationModel.SelectedEventModel> selectedEvents)
		{
			foreach (ListItemModel item in group.Items)
			{
				GroupExpanderListItemModel groupItem = item as GroupExpanderListItemModel;
				if (groupItem != null)
				{
					AddSelectedEvents(groupItem, selectedEvents);
					continue;
				}

				ComboBoxListItemModel comboBoxItem = item as ComboBoxListItemModel;
				if (comboBoxItem != null)
				{
					if (comboBoxItem.SelectedItem is SmsCustomMessageModel message)
					{
						selectedEvents.Add(new Observable.TransmitterSmsNotificationModel.SelectedEventModel
						{
							Event = comboBoxItem.ExtraData as Domain.Monitoring.MonitoringEvent.MonitoringEventBase,
							Message = message,
						});
					}
				}
			}
		}

		/// <summary>
		/// Subgroups are built recursively before the events of this group, and an empty subgroup
		/// is not attached.
		/// </summary>
		private void AddSubGroupsAndEvents(ListItemModel mainGroup, GaltaLio.Models.MonitoringEventGroupModel monitoringEventGroup, IList<SmsCustomMessageModel> messages)
		{
			foreach (GaltaLio.Models.MonitoringEventGroupModel subGroup in monitoringEventGroup.SubGroups)
			{
				GroupExpanderListItemModel groupModel = new GroupExpanderListItemModel
				{
					Id = subGroup.Id,
					Text = subGroup.Name,
					IsVisible = true,
					IsVisibleExpanded = true,
					Parent = mainGroup,
				};
				AddSubGroupsAndEvents(groupModel, subGroup, messages);

				if (groupModel.Items.Count > 0)
				{
					mainGroup.Items.Add(groupModel);
				}
			}

			foreach (GaltaLio.Models.MonitoringEvent.MonitoringEventModelBase monitoringEvent in monitoringEventGroup.MonitoringEvents)
			{
				// Events that do not support SMS notification get no combo box.
				if (!monitoringEvent.IsSmsNotificationEvent)
				{
					continue;
				}

				// Events that are not displayed are still added, hidden, so a selection restored
				// from _basedOn is kept and returned again by AddCommand.
				string controlName = _monitoringHelper.GetMonitoringEventControlName(monitoringEvent, false, out bool isDisplayed);

				ComboBoxMonitoringItemModel monitoringEventBox = new ComboBoxMonitoringItemModel
				{
					Id = monitoringEvent.DeviceEvent.Id,
					Text = controlName,
					ExtraData = monitoringEvent.DeviceEvent,
					IsVisible = isDisplayed,
					IsVisibleExpanded = isDisplayed,
					Parent = mainGroup,
				};
				// Changing the selection refreshes the parent groups' extra info through
				// UpdateParentExtraInfo.
				monitoringEventBox.ChangeStateActionWithCaller += UpdateParentExtraInfo;
				monitoringEventBox.ComboBoxItems = new List<object> { Resource.None };

				foreach (SmsCustomMessageModel message in messages)
				{
					monitoringEventBox.ComboBoxItems.Add(message);
				}

				if (_basedOn != null)
				{
					// When editing, this restores the message the existing notification had chosen
					// for the same device event, matched with Equals.
					Observable.TransmitterSmsNotificationModel.SelectedEventModel selectedEvent = _basedOn.SelectedEvents.FirstOrDefault(e => e.Event.Equals(monitoringEvent.DeviceEvent));
					if (selectedEvent != null)
					{
						monitoringEventBox.SelectedItem = selectedEvent.Message;
					}
				}

				mainGroup.Items.Add(monitoringEventBox);
				// A SelectedIndex above 0 means a message was restored, so the box is queued for
				// the parent refresh that runs in Prepare.
				if (monitoringEventBox.SelectedIndex > 0)
				{
					_comboBoxesWithActions.Add(monitoringEventBox);
				}
			}
		}

		private void UpdateParentExtraInfo(ListItemModel sender)
		{
			// A box counts toward its parents' extra info when anything other than None is
			// selected.
			WindowHelper.Expander.UpdateParentExtraInfo(sender, (ComboBoxListItemModel cb) => cb.SelectedIndex > 0);
		}
	}
}
