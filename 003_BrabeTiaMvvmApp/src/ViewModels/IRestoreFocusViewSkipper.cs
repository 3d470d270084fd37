/*
 * Holds two settable flags, CalledFromSearchView and CalledFromValidationFail.
 */
namespace BrabeTia.MvvmApp.ViewModels
{
    public interface IRestoreFocusViewSkipper
    {
        // Special focus switching behaivor

        bool CalledFromSearchView { get; set; }

        bool CalledFromValidationFail { get; set; }
    }
}
