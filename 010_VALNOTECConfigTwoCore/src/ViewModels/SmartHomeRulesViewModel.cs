/*
 * Keeps a list of rule view models built from the smart home configuration's Rules list and keeps
 * both lists in step when rules are added or removed. It tracks the current rule by both index and
 * item. Messenger subscriptions rebuild the list on a new configuration, drop rules tied to
 * connected zones or missing devices, refresh the header and add this tab's matches to searches.
 * Each change to the collection re-raises the header and publishes an
 * AutomationCollectionChangedMessage, which this class also receives. UpdateContext clears the
 * rule lists and lets each rule view model write its rule back.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Device.CpxDevice;
using GaltaLio.Factories;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.Messages.SmartHome;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.Utils;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using System.Threading.Tasks;
using GaltaLio.Resources;
using JetBrains.Annotations;
using MvvmCross;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartHomeRulesViewModel : BaseViewModel, IAddRemoveModel, IListItemSelector, IContextUpdater,
        ISearchResultTabViewModel
    {
        #region Properties

        private ObservableCollection<SmartHomeRuleViewModel> _smartHomeRuleViewModels;

        public ObservableCollection<SmartHomeRuleViewModel> SmartHomeRuleViewModels
        {
            get => _smartHomeRuleViewModels;
            set => SetProperty(ref _smartHomeRuleViewModels, value);
        }

        private int _selectedIndex;

        /// <summary>
        /// The setter copies every value into SavedIndex before storing it; -1 stands for no
        /// selection.
        /// </summary>
        public int SelectedIndexRule
        {
            get => _selectedIndex;
            set
            {
                SavedIndex = value;
                SetProperty(ref _selectedIndex, value);
            }
        }

        private SmartHomeRuleViewModel _selectedRule;

        public SmartHomeRuleViewModel SelectedRule
        {
            get => _selectedRule;
            set => SetProperty(ref _selectedRule, value);
        }

        public override string Title => Resource.Rules.ToUpper();

        private readonly IDataContext _context;
        /// <summary>
        /// The header reads this count against SmartHomeAvailableSectors. For example, 3 rules with
        /// 10 sectors shows "3/10", and AddRuleCommand refuses a new rule once the count reaches
        /// 10.
        /// </summary>
        private int _automationsCount => SmartHomeRuleViewModels.Count;

        public string HeaderText
            =>
                $"{Resource.Rules} ({Resource.Automation} {_automationsCount}/{_context.CurrentContext.Counts.SmartHomeAvailableSectors})";

        public BaseViewModel MainModel { get; set; }
        public BaseViewModel TabModel => this;
        public bool AddedItem { get; set; }
        public bool RemovedItem { get; set; }
        public int SavedIndex { get; set; }
        public bool IsMultiList { get; set; }

        #endregion


        public SmartHomeRulesViewModel(IDataContext context)
        {
            _context = context;
            // Starts with no selection so ViewAppearing can later default to the first rule.
            SelectedIndexRule = -1;

            CreateObservableCollections();

            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize));
            _subscriptionTokens.Add(_messenger.Subscribe<RemoveSmartHomeRuleMessage>(RemoveRule));
            _subscriptionTokens.Add(
                _messenger.Subscribe<AutomationCollectionChangedMessage>(RefreshContext));
            _subscriptionTokens.Add(
                _messenger.Subscribe<SmartRulesRemoveConnectedDevicesMessage>(RemoveConnectedDevices));
            _subscriptionTokens.Add(
                _messenger.Subscribe<SmartConfigurationRemoveMissingDevicesMessage>(RemoveMissingDevices));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search));
        }

        private void RemoveMissingDevices(SmartConfigurationRemoveMissingDevicesMessage message)
        {
            // The list is rebuilt only when at least one rule was reported as modified.
            if (message.ModifiedRules <= 0) return;
            Initialize(new NewConfigurationMessage(message.Sender));
        }

        private void RemoveConnectedDevices(SmartRulesRemoveConnectedDevicesMessage message)
        {
            var rules = _context.CpxObservableDevice.SmartHomeConfiguration.Rules;
            var rulesToRemove = new List<ITclRule>();

            foreach (var rule in rules)
            {
                // An event matches when its name starts with one of the message's prefixes and its
                // detail is all digits naming a connected zone, e.g. detail "12" with zone 12
                // listed. The digit check runs before int.Parse so non-numeric details never reach
                // it.
                var matchingEvents = rule.Events.Where(ev => SmartRulesRemoveConnectedDevicesMessage.MatchingEventPrefixes.Any(pr => ev.Name.StartsWith(pr))
                                                             && (Functions.IsOnlyDigits(ev.Detail) && message.ConnectedZones.Contains(int.Parse(ev.Detail))));
                // DisconnectOnly strips the matching events and keeps the rule; otherwise a rule
                // with any matching event is dropped whole.
                if (message.DisconnectOnly)
                {
                    rule.Events = rule.Events.Except(matchingEvents).ToList();
                }
                else if (matchingEvents.Any())
                {
                    rulesToRemove.Add(rule);
                }
            }

            // Assigns a new filtered list to the configuration, then rebuilds the view models from
            // it.
            _context.CpxObservableDevice.SmartHomeConfiguration.Rules = rules.Except(rulesToRemove).ToList();
            Initialize(new NewConfigurationMessage(message.Sender));
        }

        private void RefreshContext(AutomationCollectionChangedMessage message)
        {
            RaisePropertyChanged(() => HeaderText);
        }

        private async void RemoveRule(RemoveSmartHomeRuleMessage message)
        {
            // Finds the view model equal to the one in the message; RemovedAction runs only after
            // the user confirms and the removal finishes.
            var removedModel = SmartHomeRuleViewModels.SingleOrDefault(e => e.Equals(message.SmartHomeRuleViewModel));
            if (await RemoveRule(removedModel))
            {
                message.RemovedAction();
            }
        }

        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            if (viewModel is SmartHomeRuleViewModel ruleViewModel)
            {
                // IndexOf gives -1 when the view model is not in this list, which clears the
                // selection index.
                var index = SmartHomeRuleViewModels.IndexOf(ruleViewModel);
                SelectedIndexRule = index;
                SetContentCommand(viewModel);
            }
        }

        private void Search([NotNull] SearchMessage message)
        {
            // One group collects matches from every rule and is added to the message even when it
            // stays empty.
            var groups = new SearchedElementsGroup {Header = Resource.SmartHome + ": " + Resource.Rules};

            foreach (var viewModel in _smartHomeRuleViewModels)
            {
                viewModel.Search(this, message, groups);
            }

            message.SearchElementsGroups.Add(groups);
        }

        private void CreateObservableCollections()
        {
            SmartHomeRuleViewModels = new ObservableCollection<SmartHomeRuleViewModel>();
            // Each new collection instance needs its own handler, since Clear and AddRuleCommand
            // replace the collection rather than reuse it.
            SmartHomeRuleViewModels.CollectionChanged += SmartHomeRuleViewModels_CollectionChanged;
        }

        private void SmartHomeRuleViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            RaisePropertyChanged(() => SmartHomeRuleViewModels);
            RaisePropertyChanged(() => HeaderText);
            // This message also reaches this instance's RefreshContext, which raises HeaderText a
            // second time.
            _messenger.Publish(new AutomationCollectionChangedMessage(this));
        }

        private void Initialize(NewConfigurationMessage message)
        {
            // When the current device does not support smart home configuration, the existing list
            // is left as it is.
            if (!_context.CurrentContext.Properties.Support.SmartHomeConfiguration) return;
            Clear();

            // These shared lists are reset on every rebuild, so EmptyRules holds only the rules
            // from this pass.
            SmartHomeHelper.RulesWithMissingDevices.Clear();
            SmartHomeHelper.EmptyRules.Clear();

            // A rebuild sent from the devices or zones view models sets showFails, so empty rules
            // are not collected for removal.
            var showFails = message.Sender switch
            {
                SmartHomeDevicesViewModel => true,
                ZonesAndDevicesViewModel => true,
                _ => false
            };

            foreach (var rule in _context.CpxObservableDevice.SmartHomeConfiguration.Rules)
            {
                var smartHomeRuleViewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeRuleViewModel>();
                // Rules that are already observables are reused; any other rule is wrapped by the
                // factory.
                var smartHomeRuleObservable = rule as SmartHomeRuleObservable ??
                                              SmartHomeRuleFactory.Get(rule);
                smartHomeRuleViewModel.Initialize(smartHomeRuleObservable);

                SmartHomeRuleViewModels.Add(smartHomeRuleViewModel);

                if (!showFails)
                {
                    // A rule with no actions or no triggers is recorded so RemoveEmptyRuleModels
                    // can delete it later.
                    if (smartHomeRuleViewModel.Actions.Count == 0 ||
                        smartHomeRuleViewModel.Triggers.Count == 0)
                    {
                        SmartHomeHelper.EmptyRules.Add(rule);
                    }
                }
            }

            // Selects the first rule once the list is filled.
            ViewAppearing();
        }

        public async Task RemoveEmptyRuleModels()
        {
            foreach (var rule in SmartHomeHelper.EmptyRules)
            {
                // Matched by the underlying rule, and removed without a confirmation dialog.
                var match = SmartHomeRuleViewModels.FirstOrDefault(m => m.Rule.Equals(rule));
                if (match != null)
                {
                    await RemoveRule(match, false);
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            foreach (var smartHomeRuleViewModel in SmartHomeRuleViewModels)
            {
                smartHomeRuleViewModel.Dispose();
            }
        }

        public void Clear()
        {
            // Children are disposed and the collection is replaced rather than emptied, so no
            // removal events fire for them.
            foreach (var smartHomeRuleViewModel in SmartHomeRuleViewModels)
            {
                smartHomeRuleViewModel.Dispose();
            }

            CreateObservableCollections();
            SelectedIndexRule = -1;
            SelectedRule = null;
        }

        public override void ViewAppearing()
        {
            RemovedItem = true;
            if (SmartHomeRuleViewModels.Count > 0)
            {
                // The index defaults to the first rule. SelectedRule is set and shown only when
                // nothing is selected yet.
                if (SelectedIndexRule == -1) SelectedIndexRule = 0;
                if (SelectedRule == null)
                {
                    SelectedRule = SmartHomeRuleViewModels[SelectedIndexRule];
                    SelectedRule?.ViewAppearing();
                }
            }
        }

        public void AddRuleCommand()
        {
            // At the sector limit a snackbar alert is shown and nothing is added; e.g. 10 of 10
            // blocks the add.
            if (_automationsCount >=
                _context.CurrentContext.Counts.SmartHomeAvailableSectors)
            {
                _messenger.Publish(new SnackBarMessage(this,
                    SnackBarMessageFactory.AlertMessage(Resource.ElementsLimitOfThisTypeHasBeenReached)));
                return;
            }

            var rule = Mvx.IoCProvider.IoCConstruct<SmartHomeRuleViewModel>();

            // The new rule joins the configuration first, then its view model joins the
            // collection, which fires the handler.
            _context.CpxObservableDevice.SmartHomeConfiguration.Rules.Add(rule.Rule);
            SmartHomeRuleViewModels.Add(rule);

            // A replacement collection is assigned through the setter, given the handler, and the
            // handler is called directly with null arguments so the header and message go out
            // again.
            SmartHomeRuleViewModels = new ObservableCollection<SmartHomeRuleViewModel>(SmartHomeRuleViewModels);
            SmartHomeRuleViewModels.CollectionChanged += SmartHomeRuleViewModels_CollectionChanged;
            SmartHomeRuleViewModels_CollectionChanged(this, null);
            AddedItem = true;
            // Points the index at the new last rule, e.g. index 3 after the fourth rule.
            // SelectedRule is not changed here.
            SelectedIndexRule = SmartHomeRuleViewModels.Count - 1;
        }

        public async Task RemoveElementsCommand(object elements)
        {
            // Every element must be a rule view model, or Cast throws. An empty selection shows no
            // dialog and does nothing.
            var modelsCollection = ((System.Collections.IEnumerable) elements).Cast<SmartHomeRuleViewModel>().ToArray();
            if (modelsCollection.Length > 0)
            {
                var dialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                // One confirmation covers the whole batch, with its count passed to the dialog.
                // Each rule is then removed without asking again.
                if (!await _navigationService.Navigate<int, bool>(dialog, modelsCollection.Length))
                {
                    return;
                }

                foreach (var smartHomeRuleViewModel in modelsCollection)
                {
                    await RemoveRule(smartHomeRuleViewModel, false);
                }
            }
        }

        private async Task<bool> RemoveRule(SmartHomeRuleViewModel smartHomeRuleViewModel,
            bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var dialog = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                if (!await _navigationService.Navigate<int, bool>(dialog, 1))
                {
                    return false;
                }
            }

            // The index is taken before removal so a neighbouring rule can be selected afterwards.
            var index = SmartHomeRuleViewModels.IndexOf(smartHomeRuleViewModel);
            _context.CpxObservableDevice.SmartHomeConfiguration.Rules.Remove(smartHomeRuleViewModel.Rule);
            SmartHomeRuleViewModels.Remove(smartHomeRuleViewModel);
            smartHomeRuleViewModel.Dispose();

            if (SmartHomeRuleViewModels.Count > 0)
            {
                // Removing the last rule steps back one. For example, with 3 rules, removing index
                // 2 selects 1, and removing index 0 selects the new index 0.
                if (SmartHomeRuleViewModels.Count == index)
                {
                    index--;
                }

                SelectedIndexRule = index;
            }
            else
            {
                SelectedIndexRule = -1;
                SelectedRule = null;
            }

            // SelectedRule follows the new index only when it is valid; an empty list has already
            // cleared it.
            if (SelectedIndexRule >= 0)
                SelectedRule = SmartHomeRuleViewModels.ElementAt(SelectedIndexRule);

            return true;
        }

        public async void SetContentCommand(object items)
        {
            if (items == null) return;

            if (items is SmartHomeRuleViewModel ruleViewModel)
            {
                // Index, item and ViewAppearing are set before navigating to the rule.
                SelectedIndexRule = SmartHomeRuleViewModels.IndexOf(ruleViewModel);
                SelectedRule = ruleViewModel;
                ruleViewModel.ViewAppearing();
                await _navigationService.Navigate(ruleViewModel);
            }
            else
            {
                // Any other argument is treated as a list of view models. Several items clear the
                // selected rule, a single item is shown and opened, and an empty list clears the
                // selection.
                var modelsCollection = ((System.Collections.IList) items).Cast<BaseViewModel>();
                if (modelsCollection.Any())
                {
                    if (modelsCollection.Count() > 1)
                    {
                        SelectedRule = null;
                    }
                    else
                    {
                        modelsCollection.ElementAt(0).ViewAppearing();
                        await _navigationService.Navigate(modelsCollection.ElementAt(0));
                    }
                }
                else
                {
                    SelectedRule = null;
                }
            }
        }

        public void SelectListItem(object item)
        {
            if (item is SmartHomeRuleViewModel ruleViewModel)
            {
                SetContentCommand(ruleViewModel);
            }
        }


        #region IContextUpdater

        public void UpdateContext(IDevice device, bool validates = true)
        {
            // Only CPX devices carry smart home rules; other devices are ignored.
            if (device is not ICpxDevice cpxDevice) return;
            // Both the target device's rules and the context's rules are emptied, so the rules end
            // up in the order of this collection as each view model writes itself back.
            cpxDevice.SmartHomeConfiguration.Rules.Clear();
            _context.CpxObservableDevice.SmartHomeConfiguration.Rules.Clear();

            foreach (var smartHomeRuleViewModel in _smartHomeRuleViewModels)
            {
                smartHomeRuleViewModel.UpdateContext(device, validates);
            }

            _logger.Info($"{this} updated context");
        }

        #endregion
    }
}
