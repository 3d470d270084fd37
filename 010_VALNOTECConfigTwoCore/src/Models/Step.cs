/*
 * Pairs a first-level title string with a view model as its content.
 */
using BrabeTia.MvvmApp.ViewModels;

namespace VALNOTEC.Config.Two.Core.Models
{
    public class Step
    {
        public string FirstLevelTitle { get; set; }

        public BaseViewModel Content { get; set; }
    }
}
