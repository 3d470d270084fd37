/*
 * Edits an SMS forwarding rule as two phone-number items, sender then recipient. Prepare copies
 * both numbers from the incoming model and validates the recipient. AddCommand closes the dialog
 * with a new model holding both current values.
 */
using System.Collections.Generic;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Resources;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class AddSmsForwardDialogViewModel : BaseDialogViewModel<SmsForwardModel, SmsForwardModel>
    {
        private IList<ListItemModel> _smsForwardGroup;

        public bool _isValid;

        public IList<ListItemModel> SmsForwardGroup
        {
            get => _smsForwardGroup;
            set => SetProperty(ref _smsForwardGroup, value);
        }

        public bool IsValid
        {
            get => _isValid;
            set => SetProperty(ref _isValid, value);
        }

        public string AddButtonText { get; set; }

        private readonly PhoneNumberListItemModel _sender = new PhoneNumberListItemModel();
        private readonly PhoneNumberListItemModel _recipient = new PhoneNumberListItemModel();

        /// <summary>
        /// Order of the list sets the display order: sender first, recipient second.
        /// </summary>
        private void InitializeGroups()
        {
            SmsForwardGroup = new List<ListItemModel>
            {
                _sender, _recipient
            };
        }

        /// <summary>
        /// Only the recipient's changes revalidate. IsValid never depends on the sender, so an
        /// empty sender with a valid recipient still counts as valid.
        /// </summary>
        private void AddActions()
        {
            _recipient.ChangeStateAction = () =>
            {
                IsValid = _recipient.Value.IsPhoneNumber();
            };
        }

        public override void Prepare(SmsForwardModel parameter)
        {
            _sender.Value = parameter.Sender;
            _recipient.Value = parameter.Recipient;
            // Recipient alone decides whether an existing rule opens as valid.
            IsValid = _recipient.Value.IsPhoneNumber();
            AddButtonText = Resource.Save;
        }

        /// <summary>
        /// Builds a new model, so the object passed to Prepare is not modified.
        /// </summary>
        public async void AddCommand()
        {
            await CloseCommand(new SmsForwardModel
            {
                Recipient = _recipient.Value,
                Sender = _sender.Value,
            });
        }
    }
}
