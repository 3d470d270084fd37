/*
 * A dialog that lets the user pick which of one smart device's visible parameters an action should
 * set, and with what values, then returns a newly built action. Initialize stores the action being
 * edited and the button label, and Prepare must come after it. Prepare either restores that
 * action's stored values into the device's list items or offers every visible parameter. Each
 * wrapper's IsSelected change recomputes CanSaveAction, so saving is allowed only while at least
 * one parameter is ticked. AddCommand builds a new action for the device, copies each ticked value
 * into it, names it through the smart-home service and closes the dialog with it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Models.ListModels.Wrappers;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Actions.Types.ZWave;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartHomeAddActionSelectPropertiesViewModel : BaseDialogViewModel<SmartDeviceViewModel, SmartHomeActionObservable>
    {
        #region Backing Fields

        /// <summary>
        /// One wrapper per offered parameter: its IsSelected marks whether the value goes into the
        /// action, and the wrapped list item holds the value itself.
        /// </summary>
        private IList<CheckableListItemWrapper> _parametersGroup;
        private string _addButtonText;
        private bool _canSaveAction;
        private SmartHomeActionObservable _smartHomeAction;
        private SmartDeviceViewModel _smartDeviceViewModel;

        #endregion

        #region Properties

        public IList<CheckableListItemWrapper> ParametersGroup
        {
            get => _parametersGroup;
            set => SetProperty(ref _parametersGroup, value);
        }

        public string AddButtonText
        {
            get => _addButtonText;
            set => SetProperty(ref _addButtonText, value);
        }

        public bool CanSaveAction
        {
            get => _canSaveAction;
            set => SetProperty(ref _canSaveAction, value);
        }

        /// <summary>
        /// The null-conditional lets the title be read before Prepare has supplied the device,
        /// giving just the resource text and the separator.
        /// </summary>
        public override string Title => Resource.AddingActions + " - " + _smartDeviceViewModel?.SmartDevice.DisplayNameFull;

        #endregion

        #region Constructors

        public SmartHomeAddActionSelectPropertiesViewModel(ISmartHomeService smartHomeService)
        {
            _smartHomeService = smartHomeService;
            AddButtonText = Resource.Add;
            CanSaveAction = false;
        }

        #endregion

        #region Services

        private readonly ISmartHomeService _smartHomeService;

        #endregion

        #region Overrides

        public override void ViewAppearing()
        {
            base.ViewAppearing();

            // Re-evaluates the save state from the current ticks each time the view appears.
            CanSaveAction = ParametersGroup.Any(el => el.IsSelected);
        }

        public override void Prepare(SmartDeviceViewModel smartDevice)
        {
            _smartDeviceViewModel = smartDevice;

            // Only visible parameters are offered, so hidden ones are never wrapped.
            var visibleParams = _smartDeviceViewModel.ParametersGroup.Items
                .Where(e => e.IsVisible).ToList();

            // When an existing action is edited, the list holds only the parameter kinds its type
            // uses, and each one is ticked only if the stored action has a value for it.
            if (_smartHomeAction != null && _smartHomeAction.Action != null)
            {
                // Starts enabled even if every stored value is null, and the first selection
                // change recomputes it.
                CanSaveAction = true;
                ParametersGroup = new List<CheckableListItemWrapper>();

                // The stored values are written into the first visible item of the matching kind.
                // SetProperties later reads values back from these same item objects.
                var switches = visibleParams.OfType<CheckableListItemModel>();
                var sliders = visibleParams.OfType<SliderListItemModel>();
                var sliderFloats = visibleParams.OfType<SliderFloatingListItemModel>();

                switch (_smartHomeAction.Action.Type)
                {
                    case TclActionType.Switch:

                        var switchAction = _smartHomeAction.Action as ZWaveActionSwitch;
                        // A null TurnOn shows the switch off and leaves it unticked.
                        switches.First().Checked = switchAction.TurnOn ?? default;
                        ParametersGroup.Add(new CheckableListItemWrapper(switches.First()) { IsSelected = switchAction.TurnOn.HasValue });
                        break;

                    case TclActionType.Multiswitch:

                        var multiSwitchItem = _smartHomeAction.Action as ZWaveActionMultiswitch;
                        switches.First().Checked = multiSwitchItem.TurnOn ?? default;
                        sliders.First().Value = multiSwitchItem.LevelPercent ?? default;
                        ParametersGroup.Add(new CheckableListItemWrapper(switches.First()) { IsSelected = multiSwitchItem.TurnOn.HasValue });
                        ParametersGroup.Add(new CheckableListItemWrapper(sliders.First()) { IsSelected = multiSwitchItem.LevelPercent.HasValue });
                        break;

                    case TclActionType.Thermostat:

                        var thermoItem = _smartHomeAction.Action as ZWaveActionThermostat;
                        // Temperature is stored in tenths, so a stored 215 shows as 21.5. A null
                        // stored value shows 0 and stays unticked.
                        sliderFloats.First().Value = thermoItem.Temperature * 0.1 ?? default;
                        ParametersGroup.Add(new CheckableListItemWrapper(sliderFloats.First()) { IsSelected = thermoItem.Temperature.HasValue });
                        break;
                }
            }
            else
            {
                // For a new action, every visible parameter is offered and none is ticked, so
                // saving stays disabled until the user selects one.
                ParametersGroup = new List<CheckableListItemWrapper>(visibleParams.Select(item => new CheckableListItemWrapper(item)));
            }

            // Subscribes only after the list is final, so the handler's Any check sees the
            // complete set.
            foreach (var item in ParametersGroup)
            {
                item.PropertyChanged += ParamSelectionChanged;
            }
        }

        private void ParamSelectionChanged(object sender, PropertyChangedEventArgs e)
        {
            // Changes to other wrapper properties, such as the wrapped value, don't affect whether
            // saving is allowed.
            if (e.PropertyName != nameof(CheckableListItemWrapper.IsSelected)) return;
            CanSaveAction = ParametersGroup.Any(el => el.IsSelected);
        }
        #endregion

        #region Initialize

        public void Initialize(SmartHomeActionObservable actionObservable, bool addingNew = true)
        {
            _smartHomeAction = actionObservable;

            if (!addingNew)
            {
                AddButtonText = Resource.Save;
            }
        }

        #endregion

        #region Commands

        /// <summary>
        /// Builds a fresh action from the device instead of changing the one passed to Initialize,
        /// so an edit also returns a new object.
        /// </summary>
        public async void AddCommand()
        {
            var action = SmartHomeObservableFactory.GetActionObservable(_smartDeviceViewModel.SmartDevice);

            foreach (var item in ParametersGroup)
            {
                SetProperties(item, action);
            }

            // The name is computed after all values are set, so it reflects the final parameters.
            action.Name = _smartHomeService.GetActionText(action.Action);

            // Hands the finished action back to whoever navigated to this dialog.
            await CloseCommand(action);
        }

        /// <summary>
        /// Copies one wrapper into the action by matching the action's type against the list item's
        /// kind. An unticked wrapper writes null, and item kinds the action doesn't use are
        /// skipped.
        /// </summary>
        private void SetProperties(CheckableListItemWrapper listItem, SmartHomeActionObservable actionObservable)
        {
            if (actionObservable.Action is ZWaveActionMultiswitch multiItem)
            {
                if (listItem.ListItem is SliderListItemModel sliderItem)
                {
                    // The cast truncates, so a slider at 42.7 stores 42.
                    multiItem.LevelPercent = !listItem.IsSelected ? default(int?) : (int)sliderItem.Value;
                }
                if (listItem.ListItem is CheckableListItemModel checkableItem)
                {
                    multiItem.TurnOn = !listItem.IsSelected ? default(bool?) : checkableItem.Checked;
                }
            }
            else if (actionObservable.Action is ZWaveActionThermostat thermoItem)
            {
                if (listItem.ListItem is SliderFloatingListItemModel temperatureItem)
                {
                    // Converts back to tenths and truncates: 21.55 becomes 215.5 and is stored as
                    // 215.
                    thermoItem.Temperature = !listItem.IsSelected ? default(int?) : (int)(temperatureItem.Value * 10);
                }
            }
            else if (actionObservable.Action is ZWaveActionSwitch switchItem)
            {
                if (listItem.ListItem is CheckableListItemModel checkableItem)
                {
                    switchItem.TurnOn = !listItem.IsSelected ? default(bool?) : checkableItem.Checked;
                }
            }
        }

        #endregion
    }
}
