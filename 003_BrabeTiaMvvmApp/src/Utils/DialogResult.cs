namespace BrabeTia.MvvmApp.Utils
{
    public enum DialogResult
    {
        /// <summary>
        /// None is 0, the default for an unset result.
        /// </summary>
        None,
        Cancel,
        Ok,
        Save,
        DontSave,
        Yes,
        No,
        Close,
        Stop,
        // The confirming button of a dialog whose caller sets its own text (DialogType.Ok).
        Custom,

        // Names the callers use for the members above.
        OK = Ok,
        Negative = Cancel
    }
}
