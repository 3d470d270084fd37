/*
 * Observable steps of a connection progress display, with helpers over lists of them. Each step
 * keeps its flags consistent: marking it done clears failed and the reverse, and
 * IsCurrentAndNotFailed is announced again when either of its inputs changes. An optional device
 * predicate decides visibility through SetVisibilityForDevice, and a hidden step reports a single
 * space as its text. ToProgressSteps builds the list from ConnectionSteps, and SetCurrentStep
 * moves the current marker and marks earlier steps done.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using GaltaLio.Domain.Device;
using GaltaLio.Models;
using GaltaLio.Utils;
using MvvmCross.ViewModels;

namespace BrabeTia.MvvmApp.Models
{
    public class ProgressStep : MvxNotifyPropertyChanged
    {
        public ProgressStep(UniversalValue type, Func<IDevice, bool> visibilityFunc = null)
        {
            Type = type;
            IsEnable = true;
            IsVisible = true;
            IsVisibleForDevice = visibilityFunc;
        }

        public UniversalValue Type
        {
            get => _type;
            set => SetProperty(ref _type, value);
        }

        public bool IsVisible
        {
            get => _isVisible;
            set => SetProperty(ref _isVisible, value);
        }

        public bool IsDone
        {
            get => _isDone;
            set
            {
                SetProperty(ref _isDone, value);
                // Done and failed exclude each other. The nested setter does not bounce back,
                // because it only acts when set to true.
                if (_isDone) IsFailed = false;
            }
        }

        public bool IsFailed
        {
            get => _isFailed;
            set
            {
                SetProperty(ref _isFailed, value);
                if (_isFailed) IsDone = false;
                RaisePropertyChanged(() => IsCurrentAndNotFailed);
            }
        }

        public bool IsCurrent
        {
            get => _isCurrent;
            set
            {
                SetProperty(ref _isCurrent, value);
                RaisePropertyChanged(() => IsCurrentAndNotFailed);
            }
        }

        public bool IsCurrentAndNotFailed => IsCurrent && !IsFailed;

        public string Text
        {
            // A hidden step shows a single space, not its stored text.
            get => _isVisible ? _text : " ";
            set => SetProperty(ref _text, value);
        }

        public bool IsEnable
        {
            get => _isEnable;
            set => SetProperty(ref _isEnable, value);
        }

        public Func<IDevice, bool> IsVisibleForDevice;
        private string _text = string.Empty;
        private GaltaLio.Utils.UniversalValue _type;
        private bool _isVisible;
        private bool _isDone;
        private bool _isFailed;
        private bool _isCurrent;
        private bool _isEnable;

        public void SetVisibilityForDevice(IDevice device)
        {
            // With no device, the step is visible only if it has no predicate. With a device, it
            // is visible when there is no predicate or when the predicate returns true.
            IsVisible = device == null
                ? IsVisibleForDevice == null
                : IsVisibleForDevice == null || IsVisibleForDevice(device);
            // Text depends on IsVisible, so its change is announced too.
            RaisePropertyChanged(() => Text);
        }

        public override string ToString() => $"{IsDone}: {Text}";

        public override bool Equals(object obj)
        {
            var ps = obj as ProgressStep;
            // Two steps are equal when their Type values compare equal with ==.
            return ps != null && ps.Type == Type;
        }

        public override int GetHashCode() => base.GetHashCode();
    }

    public static class ProgressStepExtensions
    {
        public static IList<ProgressStep> ToProgressSteps(this ConnectionSteps steps)
        {
            var progressSteps = new List<ProgressStep>();

            foreach (var step in steps)
            {
                // The step's text comes from the description of its step value, and its visibility
                // predicate from the step's Visible.
                progressSteps.Add(new ProgressStep(step.Step)
                {
                    Text = Functions.EnumDescriptionToString(step.Step),
                    IsVisibleForDevice = step.Visible
                });
            }

            return progressSteps;
        }

        public static void SetCurrentStep(this IList<ProgressStep> steps, UniversalValue newStep)
        {
            // A null or empty list, or a step type not in the list, leaves every flag untouched.
            if (steps == null || steps.Count == 0) return;

            if (!steps.Any(s => s.Type == newStep))
            {
                return;
            }

            var step = steps.First(s => s.Type == newStep);
            var newStepIndex = steps.IndexOf(step);
            // Example: with four steps and the new step at index 2, steps 0 and 1 become done,
            // step 2 becomes current and not done, and step 3 becomes neither. Marking earlier
            // steps done also clears their IsFailed, while the current step keeps its own.
            for (var i = 0; i < steps.Count; i++)
            {
                steps[i].IsCurrent = i == newStepIndex;
                steps[i].IsDone = i < newStepIndex;
            }
        }
    }
}
