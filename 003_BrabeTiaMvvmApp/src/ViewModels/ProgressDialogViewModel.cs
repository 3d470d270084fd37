/*
 * Holds the display state of a progress dialog for a multi-step operation: percent, step list,
 * current step and error text, which the running operation updates. Setting CurrentStep marks that
 * step in Steps and re-raises Steps and IsIndeterminate. Setting ErrorText also re-raises
 * IsIndeterminate, so the busy indicator follows both. The owner supplies RetryAction and
 * IsWorking, which decide what a retry runs and whether cancel closes at once. Steps must be
 * assigned before CurrentStep, Reset, SetVisibilityForDevice or SkipStep are used.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Utils;
using GaltaLio.Domain.Device;
using GaltaLio.Resources;
using GaltaLio.Utils;
using MvvmCross;
using MvvmCross.Commands;
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.ViewModels
{
   public class ProgressDialogViewModel : BaseDialogViewModel
    {
        #region Fields

        private int _progress;
        private UniversalValue _currentStep;
        private IList<ProgressStep> _steps;
        private string _cancelText;
        private bool _cannotCancel;
        private bool _showRetry;
        private string _errorText;
        private bool _displayConnectionButton;
        private int? _mode;

        #endregion

        #region Properties

        public int Progress
        {
            get => _progress;
            set => SetProperty(ref _progress, value);
        }

        public UniversalValue CurrentStep
        {
            get => _currentStep;
            set
            {
                SetProperty(ref _currentStep, value);
                // SetCurrentStep changes the items of the existing list, not the list itself, so
                // Steps is raised by hand to make the view re-read it.
                _steps.SetCurrentStep(value);
                RaisePropertyChanged(() => Steps);
                RaisePropertyChanged(() => IsIndeterminate);
            }
        }

        /// <summary>
        /// True only while a current step exists, its parameter reads as true and there is no error
        /// text.
        /// </summary>
        public bool IsIndeterminate => CurrentStep != null && CurrentStep.ParamAsBool && string.IsNullOrEmpty(ErrorText);

        public IList<ProgressStep> Steps
        {
            get => _steps;
            set => SetProperty(ref _steps, value);
        }

        public string CancelText
        {
            get => _cancelText;
            set => SetProperty(ref _cancelText, value);
        }

        public bool CannotCancel
        {
            get => _cannotCancel;
            set => SetProperty(ref _cannotCancel, value);
        }

        public bool ShowRetry
        {
            get => _showRetry;
            set => SetProperty(ref _showRetry, value);
        }

        public string ErrorText
        {
            get => _errorText;
            set
            {
                SetProperty(ref _errorText, value);
                RaisePropertyChanged(() => IsIndeterminate);
            }
        }

        public bool DisplayConnectionButton
        {
            get => _displayConnectionButton;
            set => SetProperty(ref _displayConnectionButton, value);
        }

        public int? Mode
        {
            get => _mode;
            set => SetProperty(ref _mode, value);
        }

        public Action RetryAction { get; set; }
        /// <summary>
        /// IsWorking raises no change notification and is read only by CancelCommand.
        /// </summary>
        public bool IsWorking { get; set; }

        #endregion

        #region Events

        public event Action OnClosed;

        #endregion

        #region Public methods

        public override Task Initialize()
        {
            return base.Initialize();
        }

        public void SetVisibilityForDevice(IDevice device)
        {
            foreach (var step in Steps)
            {
                step.SetVisibilityForDevice(device);
            }
        }

        public async void CancelCommand()
        {
            ShowRetry = false;
            // TokenSource comes from the base dialog class. Cancelling it signals the running
            // operation; while IsWorking is true, the dialog is not closed here.
            TokenSource?.Cancel();

            if (!IsWorking)
            {
                await CloseCommand();

                // OnClosed fires only after the close has been awaited.
                OnClosed?.Invoke();
            }
        }

        public void RetryCommand()
        {
            // Reset runs first so the steps and error text are cleared before the retried
            // operation starts updating them.
            Reset();
            RetryAction?.Invoke();
        }

        public void Reset()
        {
            ErrorText = string.Empty;
            DisplayConnectionButton = false;
            foreach (var step in Steps)
            {
                step.IsCurrent = false;
                step.IsDone = false;
                step.IsFailed = false;
                step.SetVisibilityForDevice(null);
            }

            // First throws on an empty list, so Reset needs at least one step. Progress then
            // restarts at 0.
            Steps.First().IsCurrent = true;
            Progress = 0;
        }

        public void DisplayErrorInfo(string message, bool displayConnection =  true)
        {
            ErrorText = message;
            DisplayConnectionButton = displayConnection;
        }

        public async void ShowConnectionSettingsCommand()
        {
            _messenger.Publish<DoEventsMessage>(new DoEventsMessage(this));
            // The resolved view model is cast to BaseDialogViewModel, so its registered
            // implementation must derive from it or the cast throws.
            var settings = (BaseDialogViewModel)Mvx.IoCProvider.Resolve<IConnectionSettingsViewModel>();
            await _navigationService.Navigate(settings);
        }

        public void SkipStep(UniversalValue stepType)
        {
            // SingleOrDefault throws if two steps share the type. A missing type is ignored, and a
            // found step is disabled rather than removed.
            var step = Steps.SingleOrDefault(e => e.Type == stepType);
            if (step == null)
            {
                return;
            }

            step.IsEnable = false;
        }

        #endregion
    }
}
