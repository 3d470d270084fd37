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
        Stop
    }
}
