using System;
using System.Linq;
using System.Threading;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.MonitoringEvent;
using GaltaLio.Domain.Sms;
using GaltaLio.Models;
using GaltaLio.Models.MonitoringEvent;
using GaltaLio.Resources;
using MvvmCross;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using Xunit;

namespace Core.Tests
{
    // The transmitters' own pages, through the same left menu, Save entry and reopening as the panels' pages.
    public partial class SettingsPagesTests
    {
        [Theory]
        [InlineData(DeviceType.EPX400, typeof(PhoneLineViewModel), "PhoneLineSettingsGroup", nameof(Resource.UseExternalPhoneLine))]
        [InlineData(DeviceType.PX200NB, typeof(PhoneLineViewModel), "PhoneLineSettingsGroup", nameof(Resource.UseExternalPhoneLine))]
        [InlineData(DeviceType.PX200NB, typeof(TransmitterEventsModifiersViewModel), "SendWithAllTestsGroup", nameof(Resource.SignalQuality))]
        public void TransmitterPageChangeIsInTheSavedFile(DeviceType type, Type pageType, string group, string text)
            => PageChangeIsInTheSavedFile(type, pageType, null, group, text, null);

        // A box of the events modifiers page keeps the other bits that the device holds in the same setting.
        [Fact]
        public void TransmitterEventsModifierKeepsTheOtherBitsOfItsSetting()
        {
            NewConfiguration(DeviceType.PX200NB);
            ((DwordParam)Mvx.IoCProvider.Resolve<IDataContext>().CurrentContext.Config.GetParam(new DwordParam(90))).Value |= 0x100;
            Change(Item<ListItemModel>(Open<TransmitterEventsModifiersViewModel>(), Resource.SignalQuality, "SendWithAllTestsGroup"), null);

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            Reopen<TransmitterEventsModifiersViewModel>();
            Assert.Equal(0x100u, ((DwordParam)Mvx.IoCProvider.Resolve<IDataContext>().CurrentContext.Config.GetParam(new DwordParam(90))).Value & 0x100);
        }

        // The cellular network channel of a PX200NB: its connection settings, kept beside the profiles, saved and reopened.
        [Fact]
        public void CellularProfilesPageChangeIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.PX200NB);
            SelectChannels(Resource.CellularNetwork);
            var page = Open<CellularNetworkProfilesTransmitterViewModel>();
            // The channel is saved only with the default profile's primary server filled in.
            var profile = Assert.Single(page.DefaultProfileViewModels);
            Appear(profile);
            Change(Item<ListItemModel>(profile, Resource.Address), "127.0.0.2");
            Change(Item<ListItemModel>(profile, Resource.Port), "4711");
            var period = Item<ComboBoxTimeItemModel>(page, Resource.TestEventsPeriod, "ConnectionGroup");
            Change(period, null);
            var changed = Shown(period);

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            var opened = Reopen<CellularNetworkProfilesTransmitterViewModel>();
            Appear(opened);
            Assert.Equal(changed, Shown(Item<ComboBoxTimeItemModel>(opened, Resource.TestEventsPeriod, "ConnectionGroup")));
            Assert.Equal("127.0.0.2", Shown(Item<ListItemModel>(Assert.Single(opened.DefaultProfileViewModels), Resource.Address)));
        }

        // The inputs/outputs page of an EPX400: an input's response type changed on its page is in the reopened file (the
        // template's inputs are instant, which the page offers beside locked and delayed).
        [Fact]
        public void TransmitterInputResponseTypeIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.EPX400);
            var input = Open<InputsOutputsTransmitterViewModel>().InputsOutputsViewModels.OfType<WiredInputTransmitterViewModel>().First();
            Appear(input);
            var responseType = Item<ComboBoxListItemModel>(input, Resource.ResponseType);
            Assert.Equal(InputResponseType.Instant, responseType.SelectedItem);
            responseType.SelectedItem = InputResponseType.Delayed;

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            var opened = Reopen<InputsOutputsTransmitterViewModel>().InputsOutputsViewModels.OfType<WiredInputTransmitterViewModel>().First();
            Assert.Equal(InputResponseType.Delayed, Item<ComboBoxListItemModel>(opened, Resource.ResponseType).SelectedItem);
        }

        // A delayed input locked on its page is still delayed under the lock in the reopened file: unlocked there, it is
        // delayed again.
        [Fact]
        public void LockedTransmitterInputKeepsItsDelayedType()
        {
            NewConfiguration(DeviceType.EPX400);
            var input = Open<InputsOutputsTransmitterViewModel>().InputsOutputsViewModels.OfType<WiredInputTransmitterViewModel>().First();
            Appear(input);
            var responseType = Item<ComboBoxListItemModel>(input, Resource.ResponseType);
            responseType.SelectedItem = InputResponseType.Delayed;
            responseType.SelectedItem = InputResponseType.Locked;

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            var opened = Reopen<InputsOutputsTransmitterViewModel>().InputsOutputsViewModels.OfType<WiredInputTransmitterViewModel>().First();
            Item<CheckableListItemModel>(opened, Resource.Locked).Checked = false;
            Assert.Equal(InputResponseType.Delayed, Item<ComboBoxListItemModel>(opened, Resource.ResponseType).SelectedItem);
        }

        // The transmitter SMS page's Add notification: the dialog takes a number, the page lists the notification,
        // and the reopened file carries it.
        [Fact]
        public void TransmitterSmsNotificationAddedOnTheSmsPageIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.LX2NB);
            var page = Open<SmsSettingsTransmitterViewModel>();

            page.AddSmsNotificationCommand();
            var dialog = _setup.Shown.OfType<AddTransmitterSmsNotificationDialogViewModel>().Single();
            Assert.False(dialog.IsValid);
            ((PhoneNumberListItemModel)dialog.PhoneNumberGroup[0]).Value = "+48600100200";
            Assert.True(dialog.IsValid);
            dialog.AddCommand();
            WindowHelper.WaitUntil(() => page.SmsNotifications.Count == 1, 10);

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            Assert.Equal("+48600100200", Assert.Single(Reopen<SmsSettingsTransmitterViewModel>().SmsNotifications).PhoneNumber);
        }

        // An authorized number added, then SMS commands accepted from anyone: the reopened file accepts them from anyone.
        [Fact]
        public void TransmitterSmsCommandsFromAnyoneStayFromAnyoneWithANumberListed()
        {
            NewConfiguration(DeviceType.LX20B);
            var page = Open<SmsSettingsTransmitterViewModel>();
            var kind = Item<ComboBoxListItemModel>(page, Resource.AcceptSMSCommands);
            kind.SelectedItem = RestrictionKind.FromSelectedNumbers;
            page.AddAuthorizedPhoneNumberCommand();
            var dialog = _setup.Shown.OfType<AddAuthorizedNumberDialogViewModel>().Single();
            ((PhoneNumberListItemModel)dialog.PhoneNumberGroup[0]).Value = "+48600100200";
            dialog.AddCommand();
            WindowHelper.WaitUntil(() => page.AuthorizedPhoneNumbers.Count == 1, 10);
            kind.SelectedItem = RestrictionKind.FromAnyone;

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            Assert.Equal(RestrictionKind.FromAnyone, Item<ComboBoxListItemModel>(Reopen<SmsSettingsTransmitterViewModel>(), Resource.AcceptSMSCommands).SelectedItem);
        }

        // An output line's status message on the SMS page follows the line when its number is changed on the lines page.
        [Fact]
        public void TransmitterSmsStatusMessageFollowsARenumberedOutputLine()
        {
            NewConfiguration(DeviceType.LX3NB);
            var line = OutputLine(Open<InputsOutputsDynamicViewModel>());
            var page = Open<SmsSettingsTransmitterViewModel>();
            var message = CustomMessage(page);
            ComboBoxListItemModel Status(int number) => All(page.StatusMessagesGroup.Items).OfType<ComboBoxListItemModel>()
                .First(c => c.ExtraData is TransmitterMonitoringEventModel e && e.MonitoringGroupType == MonitoringGroupType.Output && e.DeviceEvent.EventNumber == number);
            Status(line.Id + 1).SelectedItem = message;

            Renumber(line);
            Open<SmsSettingsTransmitterViewModel>();

            Assert.Equal(message, Status(line.Id + 1).SelectedItem);
        }

        // A notification on two output lines: when one line's number is changed on the lines page, only its event moves.
        [Fact]
        public void TransmitterSmsNotificationKeepsTheOtherLineWhenALineIsRenumbered()
        {
            NewConfiguration(DeviceType.LX3NB);
            var lines = Open<InputsOutputsDynamicViewModel>();
            var line = OutputLine(lines);
            var other = OutputLine(lines);
            var page = Open<SmsSettingsTransmitterViewModel>();
            Notification(page, line, other);

            Renumber(line);

            Assert.Equal(new[] { line.Id + 1, other.Id + 1 }.OrderBy(n => n), page.SmsNotifications.Single().SelectedEvents.Select(e => (int)e.Event.EventNumber).OrderBy(n => n));
        }

        // A notification on an output line, saved and reopened: it follows the line when the line's number is changed.
        [Fact]
        public void TransmitterSmsNotificationOfTheReopenedFileFollowsARenumberedLine()
        {
            NewConfiguration(DeviceType.LX3NB);
            var line = OutputLine(Open<InputsOutputsDynamicViewModel>());
            Notification(Open<SmsSettingsTransmitterViewModel>(), line);
            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);
            var opened = (WiredInputOutputTransmitterViewModel)Reopen<InputsOutputsDynamicViewModel>().InputsOutputsViewModels.Single();

            Renumber(opened);

            var notification = Assert.Single(Open<SmsSettingsTransmitterViewModel>().SmsNotifications);
            Assert.Equal(opened.Id + 1, Assert.Single(notification.SelectedEvents).Event.EventNumber);
        }

        // The SMS page's Add notification: a custom message on the given output lines' on events.
        private void Notification(SmsSettingsTransmitterViewModel page, params WiredInputOutputTransmitterViewModel[] lines)
        {
            var message = CustomMessage(page);
            page.AddSmsNotificationCommand();
            var dialog = _setup.Shown.OfType<AddTransmitterSmsNotificationDialogViewModel>().Last();
            ((PhoneNumberListItemModel)dialog.PhoneNumberGroup[0]).Value = "+48600100200";
            foreach (var box in All(dialog.EventsGroup).OfType<ComboBoxListItemModel>().Where(b => b.ExtraData is MonitoringEventBase e
                && e.EventType == MonitoringEventType.OutputOn && lines.Any(l => e.EventNumber == l.Id + 1)))
                box.SelectedItem = message;
            dialog.AddCommand();
            WindowHelper.WaitUntil(() => page.SmsNotifications.Count == 1, 10);
        }

        // A line added on the LX3NB's lines page and turned into an output there.
        private WiredInputOutputTransmitterViewModel OutputLine(InputsOutputsDynamicViewModel lines)
        {
            var before = lines.InputsOutputsViewModels.ToList();
            lines.AddInputOutputCommand();
            _setup.Shown.OfType<AddLineBidirectionalDialogViewModel>().Last().AddCommand();
            WindowHelper.WaitUntil(() => lines.InputsOutputsViewModels.Count > before.Count, 10);
            var line = (WiredInputOutputTransmitterViewModel)lines.InputsOutputsViewModels.Except(before).Single();
            Appear(line);
            Item<ComboBoxListItemModel>(line, Resource.Role).SelectedItem = Resource.Output;
            return line;
        }

        // The line's page: the first other number offered is chosen.
        private void Renumber(WiredInputOutputTransmitterViewModel line)
        {
            Open<InputsOutputsDynamicViewModel>();
            Appear(line);
            var order = Item<ComboBoxListItemModel>(line, Resource.OrderNumber);
            order.SelectedItem = order.ComboBoxItems.First(n => (int)n != line.Id + 1);
        }

        // A custom message added through its dialog on the SMS page.
        private SmsCustomMessageModel CustomMessage(SmsSettingsTransmitterViewModel page, string text = "on")
        {
            var add = AsyncVoidCall.Start(page.AddSmsMessageCustomCommand);
            var dialog = _setup.Shown.OfType<AddSmsMessageCustomDialogTransmitterViewModel>().Last();
            ((TextListItemModel)dialog.SmsMessageGroup[0]).Value = text;
            dialog.AddCommand();
            Assert.True(SpinWait.SpinUntil(() => add.Ended, 60000));
            return page.SmsMessagesCustom.Last();
        }

        // The custom messages share the device's budget of 2000 bytes: after twelve of 160 letters, 80 letters of two bytes
        // each do not fit.
        [Fact]
        public void TransmitterSmsCustomMessagePastTheByteBudgetIsRefused()
        {
            NewConfiguration(DeviceType.LX2NB);
            var page = Open<SmsSettingsTransmitterViewModel>();
            foreach (var text in Enumerable.Repeat(new string('a', 160), 12).Append(new string('\u0105', 80)))
            {
                CustomMessage(page, text);
            }

            Assert.Equal(12, page.SmsMessagesCustom.Count);
        }
    }
}
