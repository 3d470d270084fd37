/*
 * Backs the settings screen of a wall plug smart device on top of the shared smart device view
 * model. It adds one checkable "active" item to the inherited parameters group. It copies the
 * device's BasicState into that item when the view loads or refreshes, and writes the item back as
 * 255 or 0 on save.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Resources;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartDeviceWallplugViewModel : SmartDeviceViewModel
    {
        #region Properties

        /// <summary>
        /// Checkable item that mirrors the wall plug's BasicState; it is created before
        /// InitializeGroups adds it to ParametersGroup.
        /// </summary>
        private readonly CheckableListItemModel _basicState;

        #endregion

        public SmartDeviceWallplugViewModel(IDataContext context, ISmartDeviceService smartDeviceService,
            IAppConfigurationService appConfigurationService) : base(context, smartDeviceService,
            appConfigurationService)
        {
            _basicState = new CheckableListItemModel {Text = Resource.Active};

            InitializeGroups();
            AddActions();
        }

        private void InitializeGroups()
        {
            ParametersGroup.Items.Add(_basicState);
        }

        private void AddActions()
        {
        }

        public override void Initialize(SmartDeviceObservable smartDevice)
        {
            base.Initialize(smartDevice);

            // UpdateViewWith clears noActions itself on exit, so this outer true covers only the
            // base refresh inside it.
            noActions = true;
            UpdateViewWith(smartDevice);
            noActions = false;
        }

        protected override void UpdateViewWith(SmartDeviceObservable smartDevice)
        {
            base.UpdateViewWith(smartDevice);

            if (smartDevice is not SmartDeviceWallplugObservable observable) return;

            noActions = true;
            // Any nonzero BasicState counts as checked, so a stored 1 shows the same as 255.
            _basicState.Checked = observable.BasicState != 0;
            noActions = false;
        }

        protected override void SaveParameters()
        {
            base.SaveParameters();

            // Only a wall plug base device receives the value; other device types keep just the
            // base save.
            if (SmartDevice.BaseDevice is not SmartDeviceWallplug wallplug) return;

            // Checked maps to 255 and unchecked to 0, so a device loaded with 1 and saved
            // unchanged is written back as 255.
            wallplug.BasicState = _basicState.Checked ? 255 : 0;
        }
    }
}
