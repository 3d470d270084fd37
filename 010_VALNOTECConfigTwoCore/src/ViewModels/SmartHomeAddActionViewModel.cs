/*
 * A dialog that lists the smart devices having at least one parameter or advanced option, so the
 * user can pick one to build an action for. Prepare stores the parent that opened it. Selecting a
 * row passes its index through SetContentCommand, which ignores the pick until a parent is set.
 * SetContent opens the property-selection dialog for that device, and when that dialog returns an
 * action, this one closes with the same action. If the child is cancelled, RemovedItem is set
 * instead. ViewDestroy clears the parent, so later selections do nothing.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.DataContext;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using MvvmCross;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartHomeAddActionViewModel : BaseDialogViewModel<ISmartHomeActionsHolder, SmartHomeActionObservable>, IAddRemoveModel
    {
        #region Backing Fields

        private ObservableCollection<SmartDeviceViewModel> _smartDeviceViewModels;

        #endregion

        #region Properties

        public ObservableCollection<SmartDeviceViewModel> SmartDeviceViewModels
        {
            get => _smartDeviceViewModels;
            set => SetProperty(ref _smartDeviceViewModels, value);
        }

        public override string Title => Resource.AddingActions;

        #endregion

        #region Interface Properties

        public bool AddedItem { get; set; }
        public bool RemovedItem { get; set; }
        public int SavedIndex { get; set; }
        public bool IsMultiList { get; set; }

        #endregion

        #region Constructors

        public SmartHomeAddActionViewModel(IDataContext context)
        {
            _context = context;
            // The collection must exist before InitializeCollection runs, because Clear iterates
            // it.
            CreateObservableCollections();
            InitializeCollection();
        }

        
        private void CreateObservableCollections()
        {
            SmartDeviceViewModels = new ObservableCollection<SmartDeviceViewModel>();
        }

        #endregion

        #region Services

        private readonly IDataContext _context;

        #endregion

        #region Overrides

        public override void ViewAppearing()
        {
            RemovedItem = true;
        }

        #endregion

        public void Clear()
        {
            // Each device view model is disposed before the collection is replaced by a new empty
            // one.
            foreach (var smartDeviceViewModel in SmartDeviceViewModels)
            {
                smartDeviceViewModel.Dispose();
            }

            CreateObservableCollections();
        }

        private ISmartHomeActionsHolder _parentModel;

        #region Commands

        public void SetContentCommand(object item)
        {

            // A null parent means Prepare hasn't run or the view was destroyed, so the selection
            // is dropped.
            if (_parentModel == null)
            {
                return;
            }

            if (item is int index)
            {
                // Negative indexes are ignored, including the -1 that IndexOf returns in
                // ChangeSelectedItem. An index past the end yields a null device.
                if (index >= 0)
                {
                    SetContent(SmartDeviceViewModels.ElementAtOrDefault(index)?.SmartDevice);
                }
            }
        }

        public async void SetContent(SmartDeviceObservable smartDeviceObservable)
        {
            var smartDevice = SmartDeviceViewModels.FirstOrDefault(s => s.SmartDevice.Equals(smartDeviceObservable));

            var viewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeAddActionSelectPropertiesViewModel>();
            var action = SmartHomeObservableFactory.GetActionObservable(smartDevice.SmartDevice);
            // The new action is handed over before navigation so the child's Prepare can read it.
            viewModel.Initialize(action, true);

            var actionObservable = await _navigationService.Navigate<SmartDeviceViewModel, SmartHomeActionObservable>(viewModel, smartDevice);
            if (actionObservable != null)
            {
                // Waits 50 ms after the child dialog returns, then closes this one with the
                // child's action.
                await Task.Delay(50);
                await CloseCommand(actionObservable);
            }
            else
            {
                RemovedItem = true;
            }
        }

        #endregion

        public override void ViewDestroy(bool viewFinishing = true)
        {
            _parentModel = null;
            base.ViewDestroy(viewFinishing);
        }

        #region Initialize

        private void InitializeCollection()
        {
            Clear();

            foreach (var device in _context.ObservableDevice.SmartDevices)
            {
                var smartDevice = SmartHomeObservableFactory.GetViewModelFromObservableDevice(device as SmartDeviceObservable);

                // Devices with neither parameters nor advanced options are left out of the list.
                if (smartDevice.ParametersGroup.Items.Count + smartDevice.AdvancedOptionsGroup.Items.Count > 0)
                {
                    SmartDeviceViewModels.Add(smartDevice);
                }
            }

            // Raised explicitly because the items were added after the collection was assigned.
            RaisePropertyChanged(() => SmartDeviceViewModels);
        }

        public override void Prepare(ISmartHomeActionsHolder value)
        {
            _parentModel = value;
        }

        #endregion

        public void ChangeSelectedItem(BaseViewModel viewModel)
        {
            if (viewModel is SmartDeviceViewModel smartDeviceViewModel)
            {
                var index = SmartDeviceViewModels.IndexOf(smartDeviceViewModel);
                SetContentCommand(index);
            }
        }
    }
}
