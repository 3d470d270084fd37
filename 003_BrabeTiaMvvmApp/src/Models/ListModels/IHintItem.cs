/*
 * Pairs a settable Hint string with a settable HintObservable string.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public interface IHintItem
    {
        string HintObservable { get; set; }

        string Hint { get; set; }
    }
}
