/*
 * Bindable smart-home trigger that ties a Z-Wave event to the list item shown for it, with
 * optional delegates for its header and detail text. SyncModelToEvent runs the other way from the
 * list items' change actions: it loads values from an event into the list item. Each supported
 * model type reads the part of the event it needs.
 */
using System;

using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.ListModels.Wrappers;

using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Tcl.Domain.Events.Types.Zw;

using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class SmartHomeTriggerObservable : MvxNotifyPropertyChanged
    {
        #region Backing Data

        private CheckableListItemWrapper _listItemModel;
        private ZwEvent _zwEvent;

        #endregion // Backing Data

        #region Properties

        public CheckableListItemWrapper ListItemModel
        {
            get { return _listItemModel; }
            set { SetProperty(ref _listItemModel, value); }
        }

        public ZwEvent ZwEvent
        {
            get { return _zwEvent; }
            set { SetProperty(ref _zwEvent, value); }
        }

        public Func<string> TextFunc { get; set; }

        public Func<string> DetailTextFunc { get; set; }

        /// <summary>
        /// The smart device this trigger was created for.
        /// </summary>
        public SmartDeviceObservable ConnectedDevice { get; set; }

        /// <summary>
        /// Falls back to the fixed text "Header" or "Detail" when no delegate is set.
        /// </summary>
        public string Text => TextFunc != null ? TextFunc() : "Header";

        public string DetailText => DetailTextFunc != null ? DetailTextFunc() : "Detail";

        #endregion // Properties

        public SmartHomeTriggerObservable()
        {
        }

        /// <summary>
        /// ListItemModel must be set before calling. Each type check is a separate if, so the event
        /// fields are applied according to whichever model types the list item matches.
        /// </summary>
        public void SyncModelToEvent(ZwEvent other)
        {
            var model = ListItemModel.ListItem;
            var rangeEvent = other as ITclRangeEvent;

            if (model is RangeSliderListItemModel sliderModel)
            {
                sliderModel.Value = rangeEvent.UpperValue;
                sliderModel.LowerValue = rangeEvent.LowerValue;
            }

            if (model is RangeSliderFloatingListItemModel floatingModel)
            {
                // Floating sliders show tenths, so UpperValue 215 becomes 21.5.
                floatingModel.Value = rangeEvent.UpperValue * 0.1;
                floatingModel.LowerValue = rangeEvent.LowerValue * 0.1;
            }

            // Takes the value from an equality event, else from a multiswitch event, else 0.
            int value = (other is ITclEqualEvent equalEvent
                ? equalEvent?.Value
                : (other as MultiswitchEvent)?.Value)
                    ?? 0;

            if (model is CheckableListItemModel checkModel)
            {
                // Any non-zero value, such as 255 from a dimmer's on state, checks the box.
                checkModel.Checked = value != 0;
            }

            if (model is ComboBoxListItemModel comboModel)
            {
                // The integer value is cast straight to a thermostat mode for the combo box
                // selection.
                comboModel.SelectedItem = (ThermostatModeEvent.Mode)value;
            }
        }
    }
}
