/*
 * Dialog view model holding one bindable text for the current step, which raises a change
 * notification when set.
 */
using MvvmCross.Navigation;

namespace BrabeTia.MvvmApp.ViewModels
{
   public class WaitingDialogViewModel : BaseDialogViewModel
    {
        #region Properties

        private string _currentStep;
        public string CurrentStep
        {
            get => _currentStep;
            set => SetProperty(ref _currentStep, value);
        }

        #endregion
    }
}
