/*
 * Backs a dialog for entering or editing one custom SMS message. The constructor builds a single
 * text item, and Initialize publishes it as the dialog's only list entry and ties IsValid to
 * whether its text is non-empty. Prepare pre-fills the text from the passed message and relabels
 * the button to Save. AddCommand closes the dialog with a new model holding the entered text.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross.Commands;
using System.Collections.Generic;
using System.Threading.Tasks;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class AddSmsMessageCustomDialogViewModel : BaseDialogViewModel<SmsCustomMessageModel, SmsCustomMessageModel>
    {
        private IList<ListItemModel> _smsMessageGroup;
        public IList<ListItemModel> SmsMessageGroup
        {
            get { return _smsMessageGroup; }
            set { SetProperty(ref _smsMessageGroup, value); }
        }

        private bool _isValid;
        public bool IsValid
        {
            get { return _isValid; }
            set { SetProperty(ref _isValid, value); }
        }

        private readonly TextListItemModel _messageText;
        private readonly IDataContext _context;
        public string AddButtonText { get; set; } = Resource.Add;

        public AddSmsMessageCustomDialogViewModel(IDataContext context)
        {
            _context = context;

            // The device's SmsCustomMessageLength count is handed to the text item at
            // construction, so it comes from the context's device as it stands when the dialog is
            // created.
            _messageText = new TextListItemModel(_context.ObservableDevice.Counts.SmsCustomMessageLength)
            {
                Text = Resource.SmsMessageText
            };
        }

        public override async Task Initialize()
        {
            InitializeGroups();
            AddActions();
            await base.Initialize();
        }

        private void InitializeGroups()
        {
            SmsMessageGroup = new List<ListItemModel>
            {
                _messageText
            };
        }

        private void AddActions()
        {
            // Whenever the item invokes this action, IsValid is recomputed: null or empty text
            // gives false, any other text gives true.
            _messageText.ChangeStateAction = () =>
            {
                IsValid = !string.IsNullOrEmpty(_messageText.Value);
            };
        }

        public override void Prepare(SmsCustomMessageModel parameter)
        {
            // The incoming message seeds the editable text, and the caption switches from the
            // default Add to Save.
            _messageText.Value = parameter.Message;
            AddButtonText = Resource.Save;
        }

        public async void AddCommand()
        {
            // A fresh model carrying only Message is returned rather than the prepared parameter,
            // so no other fields of the original are passed back.
            await CloseCommand(new SmsCustomMessageModel()
            {
                Message = _messageText.Value
            });
        }

    }
}
