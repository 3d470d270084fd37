/*
 * Plain data for a button: a Type reference, an icon name and a text, with no behaviour.
 */
using System;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class StartViewButtonModel : Object
    {
        public Type RightMenuModel { get; set; }
        public string IconName { get; set; }
        public string Text { get; set; }
    }
}
