/*
 * Dialog that asks for the administrator access code before users can be modified. Prepare
 * receives the administrator user. The single password field in PasswordGroup collects the typed
 * code, and OpenCommand compares it with that user's code. On a match the code is stored through
 * the configuration service and the dialog closes with true; on a mismatch the error is shown and
 * the dialog stays open. Editing the field hides the error again.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Users;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using MvvmCross.Commands;
using MvvmCross.ViewModels;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The dialog takes the administrator user as input and returns a bool result.
    /// </summary>
    public class AccessToModifyUsersDialogViewModel : BaseDialogViewModel<IUser, bool>
    {
        private bool _errorVisible;

        public bool ErrorVisible
        {
            get => _errorVisible;
            set => SetProperty(ref _errorVisible, value);
        }
        private ICollection<ListItemModel> _passwordGroup;
        private readonly PasswordTextListItemModel _adminCode;
        private readonly IAppConfigurationService _appConfigurationService;

        public ICollection<ListItemModel> PasswordGroup
        {
            get => _passwordGroup;
            set => SetProperty(ref _passwordGroup, value);
        }
        private IUser _adminUser;
        /// <summary>
        /// Value reads and writes the password field directly, so the view and the field always
        /// hold the same code.
        /// </summary>
        public string Value
        {
            get => _adminCode.Value;
            set => _adminCode.Value = value;
        }

        public AccessToModifyUsersDialogViewModel(IAppConfigurationService appConfigurationService)
        {
            _adminCode = new PasswordTextListItemModel(7) 
            { 
                Text = Resource.AccessCodeAdmin,
                IsVisible = true,
                CanPeek = true,
                Hint = Resource.EnterCode,
                ValueRegexAction = Functions.IsCodeText

            };
            _appConfigurationService = appConfigurationService;
            // Any edit of the field clears the error flag, so the message from a wrong attempt
            // disappears as soon as the user changes the code.
            _adminCode.ChangeStateAction = () =>
            {
                ErrorVisible = false;
            };

            PasswordGroup = new List<ListItemModel> { _adminCode };
        }

        public override void Prepare(IUser adminUser)
        {
            _adminUser = adminUser;
        }

        public async void OpenCommand()
        {
            // A wrong code keeps the dialog open, and nothing is stored or returned.
            if (!IsCorrectCode())
            {
                ErrorVisible = true;
                return;
            }   
            // The code is saved only after it matched, and only then does the dialog close with
            // true.
            _appConfigurationService.SetAdminCode(_adminCode.Value);
            await CloseCommand(true);
        }

        private bool IsCorrectCode()
        {
            // Exact, case-sensitive string comparison. Without an administrator no code matches.
            return _adminUser?.Code == _adminCode.Value;
        }
    }
}
