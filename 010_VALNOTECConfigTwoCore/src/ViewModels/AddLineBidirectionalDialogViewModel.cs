/*
 * A dialog view model for adding one bidirectional line, where the user picks a wired input or
 * wired output role and a free line number. Prepare fills the number combo with the counted line
 * numbers that no wired output or input already uses, selects the first one and sets the input
 * role as the default. The role setters keep the two flags exclusive and update CurrentLineType
 * and the number's hint text. AddCommand turns the chosen 1-based number into a 0-based
 * NewBidirectionalLine and closes the dialog with it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Models.NewZoneOrDevice;
using GaltaLio.Resources;
using GaltaLio.Utils;
using GaltaLio.Utils.Enums;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
	public class AddLineBidirectionalDialogViewModel : BaseDialogViewModel
		<InputsOutputsDynamicViewModel, NewBidirectionalLine>
	{
		private bool _isWiredInput;
		private bool _isWiredOutput;
		private GroupType _currentLineType;
		private GroupListItemModel _generalGroup;
		private readonly ComboBoxListItemModel _currentLineNumber;

		private readonly IDataContext _context;

		public bool IsWiredInput
		{
			get => _isWiredInput;
			set
			{
				SetProperty(ref _isWiredInput, value);
				// Clearing a flag stops here, so when one setter clears the other flag the second
				// setter returns at once and the two never recurse.
				if (!value) return;
				IsWiredOutput = false;
				OnRoleSelected(false);
			}
		}

		public bool IsWiredOutput
		{
			get => _isWiredOutput;
			set
			{
				SetProperty(ref _isWiredOutput, value);
				if (!value) return;
				IsWiredInput = false;
				OnRoleSelected(true);
			}
		}

		public GroupType CurrentLineType
		{
			get => _currentLineType;
			set => SetProperty(ref _currentLineType, value);
		}

		public GroupListItemModel GeneralGroup
		{
			get => _generalGroup;
			set => SetProperty(ref _generalGroup, value);
		}

		public string Info { get; set; }

		public AddLineBidirectionalDialogViewModel(IDataContext context)
		{
			_generalGroup = new GroupListItemModel();

			_currentLineNumber = new ComboBoxListItemModel
			{
				Text = Resource.OrderNumber,
				Info = Resource.IsEqualToInputNumber
			};

			_context = context;

			Title = Resource.AddLineIO;
			Info = Resource.Role;
			GeneralGroup.Items = new List<ListItemModel> {_currentLineNumber};
		}

		public void WiredInputSelectedCommand()
		{
			IsWiredInput = true;
		}

		public void WiredOutputSelectedCommand()
		{
			IsWiredOutput = true;
		}

		private void OnRoleSelected(bool isRoleOutput)
		{
			if (isRoleOutput)
			{
				_currentLineNumber.Info = Resource.IsEqualToOutputNumber;
				CurrentLineType = GroupType.WiredOutput;
			}
			else
			{
				_currentLineNumber.Info = Resource.IsEqualToInputNumber;
				CurrentLineType = GroupType.WiredInput;
			}
		}

		private void CreateComboItems()
		{

			// Candidates run 1-based from 1 to the count, and existing Ids are 0-based, so each
			// gets +1 before Except; e.g. count 4 with an output of Id 0 and an input of Id 2
			// leaves 2 and 4.
			var sourceList = Enumerable.Range(0 + 1, _context.CurrentContext.Counts.BidirectionalInputsOutputs);
			var destinationList = _context.ObservableDevice.WiredOutputs.Select
				(wo => wo.Id + 1).Concat(_context.ObservableDevice.WiredInputs.Select(wi => wi.Id + 1));
			var difference = sourceList.Except(destinationList);
			_currentLineNumber.ComboBoxItems = difference.Cast<object>().ToList();
		}

		public async void AddCommand()
		{
			// Converts the displayed 1-based number back to 0-based, so choosing 4 gives
			// LineNumber 3.
			var lineNumber = Convert.ToInt32(_currentLineNumber.SelectedItemObservable) - 1;
			NewBidirectionalLine result = null;

			// If neither role type is set, result stays null and the dialog closes just as
			// CloseCommand does.
			if (_currentLineType == GroupType.WiredInput)
			{
				result = new NewBidirectionalLine {IsRoleOutput = false, LineNumber = (short) lineNumber};
			}

			if (_currentLineType == GroupType.WiredOutput)
			{
				result = new NewBidirectionalLine {IsRoleOutput = true, LineNumber = (short) lineNumber};
			}

			await CloseCommand(result);
		}

		public override Task CloseCommand()
		{
			return CloseCommand(null);
		}

		public override void Prepare(InputsOutputsDynamicViewModel parent)
		{
			CreateComboItems();
			// Nothing is selected when every number is already taken or the count is zero, since
			// the list is then empty.
			_currentLineNumber.SelectedItem = _currentLineNumber.ComboBoxItems.FirstOrDefault();
			// Input is the default role, and setting it through the property also sets
			// CurrentLineType, which AddCommand needs to build a result.
			IsWiredInput = true;
		}
	}
}
