/*
 * Keeps the list of smart home scene editors for the connected device, one SmartHomeSceneViewModel
 * per scene in the data context's SmartHomeConfiguration.Scenes, together with the selected index
 * and selected scene. Adding or removing a scene updates both the context's Scenes list and
 * SmartHomeSceneViewModels. Every change to that collection refreshes HeaderText and publishes
 * AutomationCollectionChangedMessage. Scenes and rules share one limit of available sectors,
 * checked before a scene is added. Message handlers rebuild the list for a new configuration or
 * after missing devices are removed, handle a scene's own remove request, and gather search
 * results from every scene.
 */
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Factories;
using GaltaLio.Domain.ModelStatus;
using GaltaLio.Domain.SmartDevices;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.Messages.SmartHome;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;
using MvvmCross.ViewModels;
using GaltaLio.Resources;
using System.Linq;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Collections.Generic;
using System.Threading.Tasks;
using System;
using GaltaLio.Tcl.Domain.Scenes;
using System.Runtime.CompilerServices;
using GaltaLio.Factories;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartHomeScenesViewModel : BaseViewModel, IAddRemoveModel, IListItemSelector, IContextUpdater, ISearchResultTabViewModel
    {

        #region variables

        private ObservableCollection<SmartHomeSceneViewModel> _smartHomeSceneViewModels;
        private int _selectedIndex;
        private SmartHomeSceneViewModel _selectedScene;
        private readonly IDataContext _context;

        #endregion

        #region Properties
        #region Binding

        public ObservableCollection<SmartHomeSceneViewModel> SmartHomeSceneViewModels
        {
            get { return _smartHomeSceneViewModels; }
            set { SetProperty(ref _smartHomeSceneViewModels, value); }
        }

        public int SelectedIndexScene
        {
            get { return _selectedIndex; }
            set
            {
                // SavedIndex is copied before SetProperty, so it is updated even when the value is
                // unchanged.
                SavedIndex = value;
                SetProperty(ref _selectedIndex, value);
            }
        }

        public SmartHomeSceneViewModel SelectedScene
        {
            get { return _selectedScene; }
            set { SetProperty(ref _selectedScene, value); }
        }
        #endregion

        #region Update UI

        public override string Title => Resource.Scenes.ToUpper();

        /// <summary>
        /// Rules and scenes count against the same limit. With 3 rules and 2 scenes this gives 5,
        /// and HeaderText reads "Scenes (Automation 5/N)" for N available sectors.
        /// </summary>
        private int _automationsCount =>
            _context.CpxObservableDevice.SmartHomeConfiguration.Rules.Count +
            SmartHomeSceneViewModels.Count;

        public string HeaderText => $"{Resource.Scenes} ({Resource.Automation} {_automationsCount}/{_context.CurrentContext.Counts.SmartHomeAvailableSectors})";
        #endregion

        #region ViewModels

        public BaseViewModel MainModel { get; set; }
        public BaseViewModel TabModel => this;
        #endregion
        #endregion

        #region Messages

        public bool AddedItem { get; set; }
        public bool RemovedItem { get; set; }
        public int SavedIndex { get; set; }

        public bool IsMultiList { get; set; }

        #endregion

        public SmartHomeScenesViewModel(IDataContext context)
        {
            _context = context;
            // -1 means no scene is selected. ViewAppearing and RemoveScene treat it that way.
            SelectedIndexScene = -1;
            CreateObservableCollections();
        }

        private void RemoveMissingDevices(SmartConfigurationRemoveMissingDevicesMessage message)
        {
            // The whole list is rebuilt from the context. Initialize does not read its message, so
            // null is accepted.
            if (message.ModifiedScenes > 0)
            {
                Initialize(null);
            }
        }

        void RefreshContext(AutomationCollectionChangedMessage message)
        {
            // Rules live elsewhere but share the automation count, so their changes must refresh
            // the header too.
            RaisePropertyChanged(() => HeaderText);
        }

        async void RemoveScene(RemoveSmartHomeSceneMessage message)
        {
            // The sender must be in this list. Otherwise null is passed on, and RemoveScene fails
            // when it reads Scene.
            var smartHomeSceneViewModel = SmartHomeSceneViewModels.SingleOrDefault(e => e.Equals(message.SmartHomeSceneViewModel));

            var result = await RemoveScene(smartHomeSceneViewModel, showRemoveDialog: true);

            if (result)
            {
                // Runs the scene's callback, which closes its view, only after a confirmed
                // removal.
                message.RemovedAction.Invoke();
            }
        }

        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            if (viewModel is SmartHomeSceneViewModel model)
            {
                var newIndex = SmartHomeSceneViewModels.IndexOf(model);
                // SetContentCommand sets the same index again, then navigates to the scene.
                SelectedIndexScene = newIndex;
                SetContentCommand(viewModel);
            }
        }

        void Search(SearchMessage message)
        {
            // One group collects the matches from every scene. It is added to the message even
            // when no scene contributes.
            var treeViewModel = new SearchedElementsGroup()
            {
                Header = $"{Resource.SmartHome}: {Resource.Scenes}"
            };

            foreach (var element in _smartHomeSceneViewModels)
            {
                element.Search(this, message, treeViewModel);
            }

            message.SearchElementsGroups.Add(treeViewModel);
        }

        void CreateObservableCollections()
        {
            // Replacing the collection raises a property change through SetProperty. Each new
            // collection needs its own handler attached.
            SmartHomeSceneViewModels = new ObservableCollection<SmartHomeSceneViewModel>();
            SmartHomeSceneViewModels.CollectionChanged += 
                SmartHomeSceneViewModels_CollectionChanged;
        }


        void SmartHomeSceneViewModels_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            RaisePropertyChanged(() => SmartHomeSceneViewModels);
            RaisePropertyChanged(() => HeaderText);

            // Lets other view models that show the automation count refresh.
            _messenger.Publish(new AutomationCollectionChangedMessage(this));
        }

        void Initialize(NewConfigurationMessage message)
        {
            // Without smart home support, the existing list is left as it is.
            if (!_context.CurrentContext.Properties.Support.SmartHomeConfiguration)
            {
                return;
            }

            Clear();

            // Cleared before rebuilding because each scene's Initialize records its missing
            // devices again through AddSceneMissingDevice.
            SmartHomeHelper.ScenesWithMissingDevices.Clear();

            foreach (ITclScene scene in _context.CpxObservableDevice.SmartHomeConfiguration.Scenes)
            {
                var viewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeSceneViewModel>();
                // Every scene in the context must be a SmartHomeSceneObservable; any other type
                // passes null, and Initialize throws on scene.Name.
                viewModel.Initialize(scene as SmartHomeSceneObservable);

                // Each Add fires the collection handler, so one AutomationCollectionChangedMessage
                // is published per scene.
                SmartHomeSceneViewModels.Add(viewModel);
            }

            // Selects the first scene of the rebuilt list.
            ViewAppearing();
        }

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
            // Child scene view models are owned by this list and disposed with it.
            foreach (var viewModel in SmartHomeSceneViewModels)
            {
                viewModel.Dispose();
            }
        }

        void Clear()
        {
            // Old view models are disposed before the collection is replaced, as they are not
            // reused.
            foreach (var viewModel in SmartHomeSceneViewModels)
            {
                viewModel.Dispose();
            }

            CreateObservableCollections();
            SelectedIndexScene = -1;
            SelectedScene = null;
        }

        public override void ViewAppearing()
        {
            RemovedItem = true;

            if (SmartHomeSceneViewModels.Count > 0)
            {
                // With scenes present and nothing selected, index 0 is chosen.
                if (SelectedIndexScene == -1)
                {
                    SelectedIndexScene = 0;
                }

                if (SelectedScene == null)
                {
                    // Runs only when no scene object is selected, so an existing selection is not
                    // replaced here.
                    SelectedScene = SmartHomeSceneViewModels[SelectedIndexScene];
                    SelectedScene?.ViewAppearing();
                }
            }
        }

        public void AddSceneCommand()
        {
            // Example: with 8 sectors, 5 rules and 3 scenes give 8, so the add is refused with an
            // alert.
            if (_automationsCount >= _context.CurrentContext.Counts.SmartHomeAvailableSectors)
            {
                _messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.ElementsLimitOfThisTypeHasBeenReached)));
                return;
            }

            var viewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeSceneViewModel>();
            viewModel.Initialize();
            // The new scene goes into the context at once, so it counts and is saved like scenes
            // loaded from the device.
            _context.CpxObservableDevice.SmartHomeConfiguration.Scenes.Add(viewModel.Scene);

            SmartHomeSceneViewModels.Add(viewModel);

            // Replacing the collection with a copy raises a change of the whole property. The
            // handler is attached again for the new instance.
            SmartHomeSceneViewModels = new ObservableCollection<SmartHomeSceneViewModel>(SmartHomeSceneViewModels);
            SmartHomeSceneViewModels.CollectionChanged += new NotifyCollectionChangedEventHandler(SmartHomeSceneViewModels_CollectionChanged);

            // Called by hand with null arguments; the handler does not read them.
            SmartHomeSceneViewModels_CollectionChanged(this, null);

            AddedItem = true;
            // Only the index moves to the new last scene; SelectedScene keeps its value.
            SelectedIndexScene = SmartHomeSceneViewModels.Count - 1;
        }

        public async Task RemoveScenesCommand(object elements)
        {
            SmartHomeSceneViewModel[] modelsCollection = ((System.Collections.IEnumerable)elements).Cast<SmartHomeSceneViewModel>().ToArray();

            if (modelsCollection.Length == 0)
            {
                return;
            }

            RemoveItemsDialogViewModel removeItemsDialogViewModel =
                Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();

            // A single confirmation uses the count of selected scenes; the per-scene removals
            // below skip their own dialogs.
            var response = await _navigationService.Navigate<int, bool>(removeItemsDialogViewModel, modelsCollection.Length);

            if (response == false)
            {
                return;
            }

            foreach (var model in modelsCollection)
            {
                await RemoveScene(model, showRemoveDialog: false);
            }
        }

        async Task<bool> RemoveScene(SmartHomeSceneViewModel smartHomeSceneViewModel, bool showRemoveDialog = true)
        {
            if (showRemoveDialog)
            {
                var removeItemsDialogViewModel = Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();
                var response = await _navigationService.Navigate<int, bool>(removeItemsDialogViewModel, 1);

                if (response == false)
                {
                    return false;
                }
            }

            // The index is read before removal, so the next selection can stay in the same place.
            var index = SmartHomeSceneViewModels.IndexOf(smartHomeSceneViewModel);

            // Removed from the context first, then from the list, whose handler updates the header
            // and publishes the change.
            _context.CpxObservableDevice.SmartHomeConfiguration.Scenes.Remove(smartHomeSceneViewModel.Scene);

            SmartHomeSceneViewModels.Remove(smartHomeSceneViewModel);
            smartHomeSceneViewModel.Dispose();

            if (SmartHomeSceneViewModels.Count > 0)
            {
                // When the last item was removed, selection steps back one. With 3 scenes,
                // removing index 2 leaves a count of 2, so index 1 is chosen. Removing index 0
                // keeps index 0, now the former second scene.
                if (SmartHomeSceneViewModels.Count == index)
                {
                    index--;
                }

                SelectedIndexScene = index;
            }
            else
            {
                SelectedIndexScene = -1;
                SelectedScene = null;
            }

            // SelectedScene follows the index when one remains; an empty list leaves it null.
            if (SelectedIndexScene >= 0)
            {
                SelectedScene = SmartHomeSceneViewModels.ElementAt(SelectedIndexScene);
            }

            return true;
        }

        public async void SetContentCommand(object items)
        {
            if (items == null)
            {
                return;
            }

            if (items is SmartHomeSceneViewModel viewModel)
            {
                SelectedIndexScene = SmartHomeSceneViewModels.IndexOf(viewModel);
                SelectedScene = viewModel;
                viewModel.ViewAppearing();
                await _navigationService.Navigate(viewModel);
            }
            else
            {
                // Anything that is not a scene view model must be an IList of BaseViewModel, or
                // the cast throws.
                IEnumerable<BaseViewModel> collection = ((System.Collections.IList)items).Cast<BaseViewModel>();

                if (collection.Any())
                {
                    if (collection.Count() == 1)
                    {
                        // A single item opens without changing SelectedIndexScene.
                        BaseViewModel element = collection.ElementAt(0);
                        element.ViewAppearing();
                        await _navigationService.Navigate(element);
                    }
                    else
                    {
                        // Several selected items clear the detail selection instead of opening
                        // one.
                        SelectedScene = null;
                    }
                }
                else
                {
                    SelectedScene = null;
                }
            }
        }

        public void SelectListItem(object item)
        {
            // Other item types are ignored.
            if (item is SmartHomeSceneViewModel viewModel)
            {
                ChangeSelectedItem(viewModel);
            }
        }

        public void UpdateContext(IDevice device, bool validates = true)
        {
        }
    }
}
