/*
 * Bindable model for a dimmer smart device. It copies the basic state, dimmer level and dimmer
 * time from the domain dimmer, then builds two triggers. One is an on/off multiswitch event driven
 * by a checkbox item; the other is a range multiswitch event driven by a 1–100 % slider. Each list
 * item's ChangeStateAction writes the user's choice straight into its event, so the triggers
 * always reflect the UI state.
 */
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Events.Types.Zw;

using BrabeTia.MvvmApp.Models.ListModels;

using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class SmartDeviceDimmerObservable : SmartDeviceObservable, ISmartDeviceBasic
    {
        #region Backing Data

        private int _basicState;

        private int _dimmerLevel;

        private int _dimmerTime;
        #endregion

        #region Properties

        public int BasicState
        {
            get => _basicState;
            set => SetProperty(ref _basicState, value);
        }

        public int DimmerLevel
        {
            get => _dimmerLevel;
            set => SetProperty(ref _dimmerLevel, value);
        }

        public int DimmerTime
        {
            get => _dimmerTime;
            set => SetProperty(ref _dimmerTime, value);
        }

        #endregion

        public SmartDeviceDimmerObservable(SmartDeviceDimmer device)
            : base(device)
        {
            BasicState = device.BasicState;
            DimmerLevel = device.DimmerLevel;
            DimmerTime = device.DimmerTime;

            CreateDeviceTriggers(device);
        }

        /// <summary>
        /// Both events target the same device node; SwitchMode true marks the on/off event and
        /// false the range event. List item ids are handed out by post-increment, so the checkbox
        /// gets 0 and the slider 1.
        /// </summary>
        private void CreateDeviceTriggers(SmartDevice device)
        {
            int listItemId = 0;
            var multiswitchEventBasic = new MultiswitchEvent(device.Node)
            {
                SwitchMode = true
            };
            var multiswitchEventRange = new MultiswitchEvent(device.Node)
            {
                SwitchMode = false
            };
            var switchListItemModel = new CheckableListItemModel
            {
                Text = Resource.Active,
                Id = listItemId++
            };
            var multiswitchListItemModel = new RangeSliderListItemModel
            {
                Min = 1,
                Max = 100,
                Value = 100,
                LowerValue = 1,
                Text = Resource.BrightnessLevel,
                Sufix = Resource.UnitPercentSufix,
                Id = listItemId++
            };
            switchListItemModel.ChangeStateAction = () =>
            {
                // A checked box maps to 255 and an unchecked one to 0 on the basic event.
                multiswitchEventBasic.Value = switchListItemModel.Checked ? 255 : 0;
            };
            multiswitchListItemModel.ChangeStateAction = () =>
            {
                // Copies the slider's lower and upper bounds into the range event. For example, a
                // 20–80 selection sets LowerValue 20 and UpperValue 80.
                multiswitchEventRange.LowerValue = multiswitchListItemModel.LowerValue;
                multiswitchEventRange.UpperValue = multiswitchListItemModel.Value;
            };

            // Replaces the empty collection created by the base constructor, and holds exactly the
            // two triggers above in that order.
            Triggers = new List<SmartHomeTriggerObservable>
            {
                SmartHomeObservableFactory.GetTriggerObservable(multiswitchEventBasic, this, switchListItemModel),
                SmartHomeObservableFactory.GetTriggerObservable(multiswitchEventRange, this, multiswitchListItemModel)
            };
        }

        /// <summary>
        /// The constructor reloads state from the base device and rebuilds fresh triggers. The
        /// initializer then overwrites the three values with this instance's current ones, so
        /// unsaved edits carry over to the copy.
        /// </summary>
        public override object Clone()
        {
            return new SmartDeviceDimmerObservable(this.BaseDevice as SmartDeviceDimmer)
            {
                DimmerTime = this.DimmerTime,
                DimmerLevel = this.DimmerLevel,
                BasicState = this.BasicState
            };
        }
    }
}
