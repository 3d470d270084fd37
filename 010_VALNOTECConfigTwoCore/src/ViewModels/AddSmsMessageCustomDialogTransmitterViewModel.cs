/*
 * Lets the user enter or edit the text of one custom SMS message and returns it as a new
 * SmsCustomMessageModel. Initialize puts the single text item into the displayed group and sets
 * IsValid to follow whether that text is non-empty. Prepare fills in an existing message and
 * changes the button label to Save.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using VALNOTEC.Config.Two.Core.Models;
using GaltaLio.DataContext;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
	public class AddSmsMessageCustomDialogTransmitterViewModel : BaseDialogViewModel<SmsCustomMessageModel, SmsCustomMessageModel>
	{
		private IList<ListItemModel> _smsMessageGroup;
		private bool _isValid;
		private readonly TextListItemModel _messageText;
		private readonly IDataContext _context;

        public string AddButtonText { get; set; } = Resource.Add;

		public IList<ListItemModel> SmsMessageGroup
		{
			get => _smsMessageGroup;
			set => SetProperty(ref _smsMessageGroup, value);
		}

		public bool IsValid
		{
			get => _isValid;
			set => SetProperty(ref _isValid, value);
		}

		public AddSmsMessageCustomDialogTransmitterViewModel(IDataContext context)
		{
			_context = context;

			// The text item is built with the device's SmsCustomMessageLength count, so the
			// allowed text follows the connected device's settings.
			_messageText = new TextListItemModel(_context.ObservableDevice.Counts.SmsCustomMessageLength)
			{
				Text  = Resource.SmsMessageText,
			};
		}

		public override Task Initialize()
		{
			InitializeGroups();
			AddActions();
			return base.Initialize();
		}

		private void InitializeGroups()
		{
			SmsMessageGroup = new List<ListItemModel>
			{
				_messageText,
			};
		}

		private void AddActions()
		{
			// IsValid is recomputed on each state change of the text item; a null or empty value
			// makes it false.
			_messageText.ChangeStateAction = () => IsValid = (!string.IsNullOrEmpty(_messageText.Value));
		}

		public override void Prepare(SmsCustomMessageModel parameter)
		{
			_messageText.Value = parameter.Message;
			// Only the edit path calls Prepare, so a new message keeps the default Add label.
			AddButtonText = Resource.Save;
		}

		public async void AddCommand()
		{
			// The dialog returns a fresh model holding only the text; the object passed to Prepare
			// is not updated.
			await CloseCommand(new SmsCustomMessageModel
			{
				Message = _messageText.Value,
			});
		}
	}
}
