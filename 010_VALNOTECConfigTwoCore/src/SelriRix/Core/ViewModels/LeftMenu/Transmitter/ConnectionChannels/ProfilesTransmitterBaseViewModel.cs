namespace SelriRix.Core.ViewModels.LeftMenu.Transmitter.ConnectionChannels
{
    using BrabeTia.MvvmApp.ViewModels;

    /// <summary>
    /// Base for views listing transmitter profiles; the two flags record how the view was reached.
    /// </summary>
    public abstract class ProfilesTransmitterBaseViewModel : BaseViewModel, IRestoreFocusViewSkipper
    {
        /// <summary>
        /// Sets the content view from command type view model.
        /// </summary>
        /// <param name="profileViewModels">Command type view model.</param>
        public abstract void SetContentCommand(object profileViewModels);

        public bool CalledFromSearchView { get; set; }

        public bool CalledFromValidationFail { get; set; }
    }
}
