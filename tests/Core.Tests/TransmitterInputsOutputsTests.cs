using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Inputs;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using Xunit;

namespace Core.Tests
{
    // The transmitters' inputs/outputs and partitions pages, through the left menu, the Save entry and the reopened file.
    public partial class SettingsPagesTests
    {
        // The LX3NB's lines page: a line added as an input and turned into an output on the page, with an action on an event
        // (8 outputs fill the 2 bytes of an event in the outputs' control table), is in the reopened file.
        [Fact]
        public void LineTurnedIntoAnOutputIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.LX3NB);
            var page = Open<InputsOutputsDynamicViewModel>();
            page.AddInputOutputCommand();
            _setup.Shown.OfType<AddLineBidirectionalDialogViewModel>().Single().AddCommand();
            WindowHelper.WaitUntil(() => page.InputsOutputsViewModels.Count == 1, 10);
            var line = (WiredInputOutputTransmitterViewModel)page.InputsOutputsViewModels.Single();
            Appear(line);
            Item<ComboBoxListItemModel>(line, Resource.Role).SelectedItem = Resource.Output;
            Assert.True(line.LineRoleIsOutput);
            Appear(line);
            var action = All(line.WiredOutputViewModel.EventsControlGroup.Items).OfType<ComboBoxListItemModel>().First(i => i.IsVisible);
            Change(action, null);

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            var opened = (WiredInputOutputTransmitterViewModel)Reopen<InputsOutputsDynamicViewModel>().InputsOutputsViewModels.Single();
            Assert.True(opened.LineRoleIsOutput);
            Assert.Equal(Shown(action), Shown(All(opened.WiredOutputViewModel.EventsControlGroup.Items).OfType<ComboBoxListItemModel>().First(i => i.ExtraData.ToString() == action.ExtraData.ToString())));
        }

        // A line chosen in the static list keeps its index for the list view to go back to.
        [Fact]
        public void LineChosenInTheStaticListKeepsItsIndex()
        {
            NewConfiguration(DeviceType.LX3NB);
            var page = Open<InputsOutputsDynamicViewModel>();

            page.SelectedIndexStatic = 0;

            Assert.Equal(0, page.SavedIndex);
        }

        // An output's action on an event (its events control group) is written to the outputs' control table and read back.
        [Fact]
        public void OutputEventControlIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.EPX400);
            var output = Open<InputsOutputsTransmitterViewModel>().InputsOutputsViewModels.OfType<WiredOutputTransmitterViewModel>().First();
            Appear(output);
            var action = All(output.EventsControlGroup.Items).OfType<ComboBoxListItemModel>().First(i => i.IsVisible);
            Change(action, null);
            var changed = Shown(action);

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            var opened = Reopen<InputsOutputsTransmitterViewModel>().InputsOutputsViewModels.OfType<WiredOutputTransmitterViewModel>().First();
            Appear(opened);
            Assert.Equal(changed, Shown(All(opened.EventsControlGroup.Items).OfType<ComboBoxListItemModel>().First(i => i.Text == action.Text)));
        }

        // A partition's exit delay, arming input and an input assigned to it on the Partitions page are in the reopened file.
        [Fact]
        public void PartitionChangeIsInTheSavedFile()
        {
            NewConfiguration(DeviceType.LX2NB);
            var partition = Open<PartitionsTransmitterViewModel>().PartitionViewModels.First();
            Appear(partition);
            var exit = Item<ComboBoxTimeItemModel>(partition, Resource.ArmingDelayTimeForExit);
            Change(exit, null);
            var delay = Shown(exit);
            var arming = Item<ComboBoxListItemModel>(partition, Resource.ArmingInput);
            arming.SelectedItem = arming.ComboBoxItems.OfType<IInput>().First();
            var input = ((IInput)arming.SelectedItem).Id;
            partition.AddWiredInputsCommand();
            var dialog = _setup.Shown.OfType<AddDeviceToPartitionViewModel>().Single();
            dialog.DevicesListGroup.OfType<CheckableListItemModel>().First().Checked = true;
            dialog.AddCommand();
            WindowHelper.WaitUntil(() => partition.ConnectedWiredInputs.Count == 1, 10);
            var assigned = partition.ConnectedWiredInputs.Single().Id;

            Assert.True(Save(), ValidatorAssistant.FirstWrongField?.Text);

            var opened = Reopen<PartitionsTransmitterViewModel>().PartitionViewModels.First();
            Appear(opened);
            Assert.Equal(delay, Shown(Item<ComboBoxTimeItemModel>(opened, Resource.ArmingDelayTimeForExit)));
            Assert.Equal(input, Assert.IsAssignableFrom<IInput>(Item<ComboBoxListItemModel>(opened, Resource.ArmingInput).SelectedItem).Id);
            Assert.Equal(assigned, Assert.Single(opened.ConnectedWiredInputs).Id);
        }
    }
}
