/*
 * Hosts the smart home screen with two child tabs, one for devices and one for rules, both built
 * through the IoC container and given this object as MainModel. Changing SelectedTab hands the
 * outgoing tab the current context, refreshes the two checked flags and calls ViewAppearing on the
 * new tab. On a CheckMissingSmartHomeDevicesMessage it reads the static collections on
 * SmartHomeHelper. It then reports empty rules and rules or scenes that reference missing devices,
 * and publishes a removal message for rules whose device references are gone. After that it
 * removes empty rule models from the rules tab and clears the shared collections. Context updates
 * are forwarded to both tabs.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.SmartHome;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels.LeftMenuViewModels.CpxViewModels.HardwareViewModels.SmartHomeViewModels;
using MvvmCross;
using MvvmCross.Commands;
using MvvmCross.Plugin.Messenger;
using MvvmCross.ViewModels;
using System;
using System.Linq;
using System.Threading.Tasks;
using System.Collections.Generic;
using System.Text;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartHomeViewModel : BaseViewModel, ISmartHomeViewModel, IContextUpdater, ITabViewModel
    {
        private SmartHomeDevicesViewModel _smartHomeDevicesViewModel;
        public SmartHomeDevicesViewModel SmartHomeDevicesViewModel
        {
            get { return _smartHomeDevicesViewModel; }
            set { SetProperty(ref _smartHomeDevicesViewModel, value); }
        }
        private SmartHomeRulesViewModel _smartHomeRulesViewModel;
        public SmartHomeRulesViewModel SmartHomeRulesViewModel
        {
            get { return _smartHomeRulesViewModel; }
            set { SetProperty(ref _smartHomeRulesViewModel, value); }
        }

        private BaseViewModel _selectedTab;
        private readonly IDataContext _context;

        public BaseViewModel SelectedTab
        {
            get => _selectedTab;
            // Order matters: the tab being left is updated with the current context before it is
            // replaced. The flags are raised after the field changes so the bindings see the new
            // tab, and ViewAppearing runs on the newly selected tab.
            set
            {
                (_selectedTab as IContextUpdater)?.UpdateContext(_context.CurrentContext);
                SetProperty(ref _selectedTab, value);
                RaisePropertyChanged(() => IsDevicesChecked);
                RaisePropertyChanged(() => IsRulesChecked);

                SelectedTab.ViewAppearing();
            }
        }


        public bool IsDevicesChecked
        {
            // Compares the selected tab with the devices child; with no tab selected this yields
            // false.
            get { return SelectedTab?.Equals(SmartHomeDevicesViewModel) ?? false; }
        }

        public bool IsRulesChecked
        {
            get { return SelectedTab?.Equals(SmartHomeRulesViewModel) ?? false; }
        }

        public override string Title
        {
            get { return Resource.SmartHome; }
        }

        /// <summary>
        /// The bool argument decides whether the devices tab is navigated to alongside the rules
        /// tab.
        /// </summary>
        public IMvxAsyncCommand<bool> ShowInitialViewModelsCommand { get; }

        public SmartHomeViewModel(IDataContext context)
        {
            _context = context;
            InitializeViewModels();
            ShowInitialViewModelsCommand = new MvxAsyncCommand<bool>(ShowInitialViewModels);
            // The subscription is strong, and its token is kept in _subscriptionTokens with the
            // others.
            _subscriptionTokens.Add(_messenger.Subscribe<CheckMissingSmartHomeDevicesMessage>(CheckRuleSceneUnpaired, MvxReference.Strong));
        }

        /// <summary>
        /// Runs as async void from the messenger, so exceptions are not returned to the publisher.
        /// Steps run in sequence: an empty-rules dialog, then a missing-devices report with
        /// cleanup, then removal of empty rule models, and finally clearing of the static
        /// collections.
        /// </summary>
        private async void CheckRuleSceneUnpaired(CheckMissingSmartHomeDevicesMessage message)
        {
            if (SmartHomeHelper.EmptyRules.Count > 0)
            {
                var emptyRuleNames = $"{SmartHomeHelper.EmptyRules.Count}";

                // Placeholders are replaced by hand, and literal backslash-n sequences in the
                // resource become real newlines; for example, 3 empty rules turns "{0}" into "3".
                var message1 = Resource.EmptySmartHomeRulesRemovedTemplate.Replace("{0}", string.Format("{0}", emptyRuleNames)).Replace("\\n", "\n");

                await DialogAssistant.ShowInfoDialog(_navigationService, null, message1, Resource.SmartHomeConfiguration);

            }

            //Remove missing devices
            if (SmartHomeHelper.RulesWithMissingDevices.Count + SmartHomeHelper.ScenesWithMissingDevices.Count > 0)
            {
                // Runs when at least one rule or scene has missing devices, but only rules are
                // listed below by name.
                var removedDevicesMessage = new StringBuilder();
                removedDevicesMessage.AppendLine(Resource.RuleSceneDevicesNotFound);
                removedDevicesMessage.AppendLine();

                foreach (var deviceReference in SmartHomeHelper.RulesWithMissingDevices)
                {
                    removedDevicesMessage.AppendLine(Resource.RuleSceneDevicesMissingTemplate.Replace("{0}", Resource.Rule).Replace("{1}", deviceReference.Key.Name));
                }

                // Flattens every rule's missing devices into one sequence; duplicates across rules
                // are kept.
                var devicesToRemove = SmartHomeHelper.RulesWithMissingDevices.Values.SelectMany(el => el);

                var rulesToModify = SmartHomeHelper.FindAllRulesWithMissingDevices(_context.CpxObservableDevice.SmartHomeConfiguration.Rules, devicesToRemove, new int[0], out var missingNodes);
                var rulesChangedMessage = new SmartConfigurationRemoveMissingDevicesMessage(this, rulesToModify, missingNodes, _context, false);
#pragma warning disable 4014
                // The removal message is published only when missing nodes were found. The 100 ms
                // pause comes before the summary is appended.
                if (missingNodes.Any())
                {
                    _messenger.Publish(rulesChangedMessage);
                    await Task.Delay(100);
                    // With 2 missing nodes across 1 rule, {0} becomes "2" and {1} becomes "1".
                    var message2 = Resource.SmartHomeDevicesReferencesRemovedFromRules.Replace("{0}", string.Format("{0}", missingNodes.Count)).Replace("{1}", string.Format("{0}", rulesToModify.Count)).Replace("\\n", "\n");
                    removedDevicesMessage.AppendLine();
                    removedDevicesMessage.AppendLine(message2);
                }
#pragma warning restore 4014
                await DialogAssistant.ShowInfoDialog(_navigationService, null, removedDevicesMessage.ToString(), Resource.SmartHomeConfiguration);
            }

            //Remove rules from Listview
            if (SmartHomeHelper.EmptyRules.Count > 0)
            {
                // Removal is awaited before the rules tab is refreshed with the current context.
                await _smartHomeRulesViewModel.RemoveEmptyRuleModels();
                _smartHomeRulesViewModel.UpdateContext(_context.CurrentContext);

                var emptyRuleNames = $"{SmartHomeHelper.EmptyRules.Count}";
                var message1 = Resource.EmptySmartHomeRulesRemovedTemplate.Replace("{0}", string.Format("{0}", emptyRuleNames)).Replace("\\n", "\n");
                await DialogAssistant.ShowInfoDialog(_navigationService, null, message1, Resource.SmartHomeConfiguration);

            }

            // These collections are static and shared, so they are emptied here to keep the next
            // message from reporting the same entries.
            SmartHomeHelper.EmptyRules.Clear();
            SmartHomeHelper.RulesWithMissingDevices.Clear();
            SmartHomeHelper.ScenesWithMissingDevices.Clear();
        }

        private void InitializeViewModels()
        {
            // Built through the container so their dependencies are injected. The MainModel
            // back-reference lets each child reach this host.
            SmartHomeDevicesViewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeDevicesViewModel>();
            SmartHomeRulesViewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeRulesViewModel>();

            SmartHomeDevicesViewModel.MainModel = this;
            SmartHomeRulesViewModel.MainModel = this;
        }

        private async Task ShowInitialViewModels(bool addDevices)
        {
            // Both navigations start before either is awaited and then finish together through
            // WhenAll.
            var tasks = new List<Task>();
            if (addDevices)
            {
                tasks.Add(_navigationService.Navigate(_smartHomeDevicesViewModel));
            }

            tasks.Add(_navigationService.Navigate(_smartHomeRulesViewModel));
            await Task.WhenAll(tasks);
        }


        /// <summary>
        /// Disposes the base first, then both children and whichever tab is selected.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            SmartHomeDevicesViewModel.Dispose();
            SmartHomeRulesViewModel.Dispose();

            SelectedTab?.Dispose();
        }

        /// <summary>
        /// Navigates straight to the rules child; as async void, its result is not observed by the
        /// caller.
        /// </summary>
        public async void SelectRulesCommand()
        {
            await _navigationService.Navigate(SmartHomeRulesViewModel);
        }

        public async void SelectDevicesCommand()
        {
            await _navigationService.Navigate(SmartHomeDevicesViewModel);
        }

        /// <summary>
        /// Passes the same device and validates flag to both children, devices first.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            _smartHomeDevicesViewModel.UpdateContext(device, validates);
            _smartHomeRulesViewModel.UpdateContext(device, validates);
        }
    }
}
