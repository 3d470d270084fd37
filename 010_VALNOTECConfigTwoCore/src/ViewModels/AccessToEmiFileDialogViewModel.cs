/*
 * Asks for a service or installer code before an EMI configuration is opened. Prepare keeps the
 * EmiConfig passed in by navigation, and OpenCommand hands the typed code plus that config to the
 * configuration service. A correct code closes the dialog with the service's result; a wrong one
 * only raises ErrorVisible. Prepare has to run before OpenCommand, or the service is given a null
 * config.
 */
using GaltaLio.Domain.Emi;
using System;
using System.Collections.Generic;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Services;
using MvvmCross;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Models;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class AccessToEmiFileDialogViewModel : BaseDialogViewModel<EmiConfig, AccessToEmiFileResult>
    {
        private bool _errorVisible;
        public bool ErrorVisible
        {
            get => _errorVisible;
            set => SetProperty(ref _errorVisible, value);
        }

        private ICollection<ListItemModel> _passwordGroup;
        public ICollection<ListItemModel> PasswordGroup
        {
            get => _passwordGroup;
            set => SetProperty(ref _passwordGroup, value);
        }

        /// <summary>
        /// The same instance is the only item in PasswordGroup, so reading Value here gives what
        /// the user typed into the bound field.
        /// </summary>
        private readonly PasswordTextListItemModel _serviceOrInstallerCode;

        private readonly IMemoryMapService _memoryMapService;
        private readonly IConfigurationService _configurationService;

        public AccessToEmiFileDialogViewModel(IMemoryMapService memoryMapService, IConfigurationService configurationService)
        {
            // Typed input is checked through Functions.IsCodeText, and CanPeek lets the user
            // reveal the hidden text.
            _serviceOrInstallerCode = new PasswordTextListItemModel(7)
            {
                Text = Resource.ServiceOrInstallerCode,
                IsVisible = true,
                Hint = Resource.EnterCode,
                CanPeek = true,
                ValueRegexAction = Functions.IsCodeText
            };

            _memoryMapService = memoryMapService;
            _configurationService = configurationService;

            PasswordGroup = new List<ListItemModel> { _serviceOrInstallerCode };
        }

        private EmiConfig _emiConfig;
        public override void Prepare(EmiConfig parameter)
        {
            _emiConfig = parameter;
        }

        public async void OpenCommand()
        {
            // The whole result object, not only IsCorrectCode, becomes the dialog's return value
            // when the code is accepted.
            var result = _configurationService.AccessToEmiFromCode(_serviceOrInstallerCode.Value, _emiConfig);

            if (result.IsCorrectCode)
            {
                await CloseCommand(result);
            }
            else
            {
                // The dialog stays open on a wrong code, so the user can type again.
                ErrorVisible = true;
            }
        }
    }
}
