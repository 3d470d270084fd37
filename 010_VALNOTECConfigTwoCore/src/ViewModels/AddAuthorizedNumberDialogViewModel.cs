/*
 * Edits one authorized phone number in a dialog. Prepare copies the incoming number into a single
 * phone-number list item and validates it. Initialize builds the one-item group and attaches a
 * change callback that re-runs IsPhoneNumber on the item. AddCommand closes the dialog with a new
 * model built from the item's current text.
 */
using System.Collections.Generic;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Resources;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class AddAuthorizedNumberDialogViewModel : BaseDialogViewModel<AuthorizedPhoneNumberModel, AuthorizedPhoneNumberModel>
    {
        private IList<ListItemModel> _phoneNumberGroup;
        private bool _isValid;

        public IList<ListItemModel> PhoneNumberGroup
        {
            get => _phoneNumberGroup;
            set => SetProperty(ref _phoneNumberGroup, value);
        }

        public bool IsValid
        {
            get => _isValid;
            set => SetProperty(ref _isValid, value);
        }

        public string AddButtonText { get; set; }

        /// <summary>
        /// One instance serves the group list, the change callback, Prepare and AddCommand, so the
        /// text edited in the list is the text AddCommand returns.
        /// </summary>
        private readonly PhoneNumberListItemModel _phoneNumber = new PhoneNumberListItemModel();

        public override Task Initialize()
        {
            InitializeGroups();
            AddActions();

            return base.Initialize();
        }

        private void InitializeGroups()
        {
            PhoneNumberGroup = new List<ListItemModel>
            {
                _phoneNumber,
            };
        }

        private void AddActions()
        {
            // Re-checks validity on every state change of the item, so IsValid follows typing
            // after Prepare's first check.
            _phoneNumber.ChangeStateAction = () =>
            {
                IsValid = _phoneNumber.Value.IsPhoneNumber();
            };
        }

        public override void Prepare(AuthorizedPhoneNumberModel parameter)
        {
            _phoneNumber.Value = parameter.PhoneNumber;
            // Validates the loaded number at once, so an existing invalid number opens with
            // IsValid false.
            IsValid = _phoneNumber.Value.IsPhoneNumber();
            AddButtonText = Resource.Save;
        }

        /// <summary>
        /// Returns a fresh model rather than the one passed to Prepare, so the caller's object is
        /// left unchanged.
        /// </summary>
        public async void AddCommand()
        {
            await CloseCommand(new AuthorizedPhoneNumberModel
            {
                PhoneNumber = _phoneNumber.Value,
            });
        }
    }
}
