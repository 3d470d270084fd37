/*
 * Backs the application settings dialog with one settings group holding two combo boxes, language
 * and colour theme, filled from the language service and the desktop app configuration. The
 * constructor builds the group, then selects the saved language and theme, loading theme resources
 * if they differ from the theme last loaded. Saving writes both choices back, reloads the theme
 * when needed and persists the configuration. It then publishes a snack-bar warning for a language
 * change and a theme-changed message for a theme change, calls SetDependent and closes. A search
 * message subscription lets the global search match this dialog's items under its title.
 */
using BrabeTia.Desktop.Services.ThemeService;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.Models;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Localization;
using GaltaLio.Factories;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils.Logger;
using GaltaLio.Utils.Logger.Logger;
using GaltaLio.Utils.Logger.LogMessages;
using MvvmCross;
using MvvmCross.Plugin.Messenger;
using System;
using System.Collections.Generic;
using System.Linq;

namespace VALNOTEC.Config.Two.Desktop.ViewModels
{
    public class ApplicationSettingsDesktopViewModel : BaseDialogViewModel, IApplicationSettingsViewModel
    {
        BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel _settingsGroup;
        public BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel SettingsGroup
        {
            get => _settingsGroup;
            set => SetProperty(ref _settingsGroup, value);
        }

        public override string Title { get => Resource.ApplicationSettings; }

        /// <summary>
        /// Both combo boxes are created in the constructor and placed in SettingsGroup, so later
        /// changes to their selected items show up in the group.
        /// </summary>
        readonly ComboBoxListItemModel _language;
        readonly ComboBoxListItemModel _theme;

        /// <summary>
        /// Set once during construction to the language selected at load time; saving does not
        /// update it.
        /// </summary>
        public Language StartingLanguage { get; private set; }

        readonly ILanguageService _languageService;
        readonly IAppConfigurationService _appConfigurationService;

        public ApplicationSettingsDesktopViewModel(ILanguageService languageService, IAppConfigurationService appConfigurationService)
        {
            _settingsGroup = new BrabeTia.MvvmApp.Models.ListModels.GroupListItemModel() { Text = Resource.Settings };
            _language = new ComboBoxListItemModel() { Text = Resource.Language };
            _theme = new ComboBoxListItemModel() { Text = Resource.ColorTheme, ComboBoxItems = new List<object>() { ThemeColor.Dark, ThemeColor.Light } };
            _languageService = languageService;
            _appConfigurationService = appConfigurationService;

            // A strong reference keeps the subscription alive for as long as the messenger holds
            // it, instead of letting it be collected with a weak reference.
            _messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong);

            // InitializeGroups runs first because it reads SettingsGroup, which the field
            // initialisation above has just created.
            InitializeGroups();
            InitializeLanguage();
            InitializeAppConfiguration();
        }

        private void Search(SearchMessage message)
        {
            SearchedElementsGroup searchedElementsGroup = new SearchedElementsGroup { Header = Title };
            SearchAssistant.AddGroup(this, _settingsGroup, searchedElementsGroup, message.SearchText);
            message.SearchElementsGroups.Add(searchedElementsGroup);
        }

        private void InitializeLanguage()
        {
            ICollection<Language> availableLanguages = _languageService.GetAvailableLanguages();
            _language.ComboBoxItems = availableLanguages.Cast<object>().ToList();
            AppConfigurationDesktop appConfiguration = _appConfigurationService.GetConfiguration() as AppConfigurationDesktop;
            // Without a desktop configuration the first available language is selected; with one,
            // the language whose Shortcut matches is selected, or null if none matches.
            Language selectedLanguage = appConfiguration is not null ? availableLanguages.FirstOrDefault(e => e.Shortcut == appConfiguration.LanguageShortcut) : availableLanguages.FirstOrDefault();
            _language.SelectedItem = selectedLanguage;
            StartingLanguage = selectedLanguage;
        }

        public async void SaveConfigurationCommand()
        {
            AppConfigurationDesktop appConfiguration = _appConfigurationService.GetConfiguration() as AppConfigurationDesktop;
            if (appConfiguration is null) return;

            Language selectedLanguage = _language.SelectedItem as Language;
            // A null selection gives a null shortcut, so clearing the language counts as a change
            // whenever a shortcut was stored.
            bool isChangeLanguage = appConfiguration.LanguageShortcut != selectedLanguage?.Shortcut;
            appConfiguration.LanguageShortcut = selectedLanguage?.Shortcut;

            // If the theme box holds no ThemeColor, the enum's default value is saved.
            ThemeColor selectedTheme = _theme.SelectedItem is ThemeColor s ? s : default;
            bool isChangetheme = appConfiguration.Theme != selectedTheme;
            appConfiguration.Theme = selectedTheme;

            IThemeService themeService = Mvx.IoCProvider.Resolve<IThemeService>();
            string selecteretdThemeName = appConfiguration.Theme.ToString();
            // Resources are reloaded only when the saved theme's name differs from the one the
            // theme service last loaded, so saving an unchanged theme does no reload.
            if (themeService.LastUsedTheme != selecteretdThemeName)
            {
                themeService.LoadThemeResources($"{_theme.SelectedItem}");
            }

            // The configuration is persisted before the change messages go out, so their handlers
            // see the saved values.
            _appConfigurationService.SaveConfiguration();
            if (isChangeLanguage)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.WarringMessage(Resource.InfoChangesLanguage)));
            }
            if (isChangetheme)
            {
                _messenger.Publish(new ThemeChangedMessage(this));
            }
            _appConfigurationService.SetDependent();
            await CloseCommand();
        }

        private void InitializeAppConfiguration()
        {
            // This is a hard cast: a configuration of another type throws here, while a null one
            // makes the method return with the theme left unselected.
            AppConfigurationDesktop appConfiguration = (AppConfigurationDesktop)_appConfigurationService.GetConfiguration();
            if (appConfiguration is null) return;

            _theme.SelectedItem = appConfiguration.Theme;

            IThemeService themeService = Mvx.IoCProvider.Resolve<IThemeService>();
            string selecteretdThemeName = appConfiguration.Theme.ToString();
            if (themeService.LastUsedTheme != selecteretdThemeName)
            {
                themeService.LoadThemeResources($"{_theme.SelectedItem}");
            }

            _appConfigurationService.SetDependent();

        }
        private void InitializeGroups()
        {
            SettingsGroup.Items = new List<BrabeTia.MvvmApp.Models.ListModels.ListItemModel>() { _language, _theme };
        }
    }
}
