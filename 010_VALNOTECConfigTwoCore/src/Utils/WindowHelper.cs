/*
 * Shared static UI helpers: flags for the app's current window state, a way to run work on the
 * main thread, a blocking poll, and a routine that marks group expanders as "Selected" based on
 * their contents.
 */
using BrabeTia.MvvmApp.Models.ListModels;
using VALNOTEC.Config.Two.Core.Models;
using GaltaLio.Resources;
using MvvmCross;
using MvvmCross.Base;
using System.Linq;
using System;
using System.Threading.Tasks;

namespace VALNOTEC.Config.Two.Core.Utils
{
    public static class WindowHelper
    {
        public static bool FirmwareUpdating { get; set; } = false;

        public static bool ControlPanelOpened { get; set; }
        
        public static bool EventsHistoryOpened { get; set; }

        public static bool InStartView { get; set; }

        /// <summary>
        /// Queues the action on the main-thread dispatcher from the MvvmCross container and returns
        /// without waiting for it to run; a null action does nothing.
        /// </summary>
        public static void ExecuteOnGuiThread(Action action)
        {
            Mvx.IoCProvider.Resolve<IMvxMainThreadAsyncDispatcher>().ExecuteOnMainThreadAsync(() => {
                action?.Invoke();
            }, true);
        }

        /// <summary>
        /// Polls func on a thread-pool task, pausing miliseconds between checks, and blocks the
        /// calling thread until func returns true; if func never returns true, the call never
        /// returns. Example: with 100 and func first true on the third check, there are two pauses,
        /// about 200 ms in all.
        /// </summary>
        public static void WaitUntil(Func<bool> func, int miliseconds)
        {
            var task = Task.Run(async () =>
            {
                while (!func.Invoke())
                    await Task.Delay(miliseconds);
            });
            task.Wait();
        }

        public static string CurrentConfigName { get; set; } = Resource.New2;


        public static class Expander
        {

            /// <summary>
            /// Updates ExtraInfoRight on sender's parent expander, then repeats for that parent's
            /// parent. Comboboxes take precedence: if any exist, the parent is Selected when one
            /// matches extraInfoMatching; otherwise it is Selected when any child expander shows
            /// text, and a parent with neither keeps its value. At the top, where the parent is not
            /// an expander, a sender that is itself an expander is recomputed from its child
            /// expanders.
            /// </summary>
            public static void UpdateParentExtraInfo(ListItemModel sender, Func<ComboBoxListItemModel, bool> extraInfoMatching)
            {
                if (sender != null)
                {
                    var par = sender.Parent as GroupExpanderListItemModel;
                    if (par != null)
                    {
                        //check if some combobox in items is selected
                        var comboboxs = par.Items.OfType<ComboBoxListItemModel>();
                        var expanders = par.Items.OfType<GroupExpanderListItemModel>();

                        if (comboboxs.Any())
                        {
                            par.ExtraInfoRight = comboboxs.Any(cb => extraInfoMatching.Invoke(cb)) ?
                                Resource.Selected : string.Empty;
                        }
                        else if (expanders.Any())
                        {
                            par.ExtraInfoRight = expanders.Any(ge => !string.IsNullOrEmpty(ge.ExtraInfoRight)) ?
                                Resource.Selected : string.Empty; ;
                        }

                        UpdateParentExtraInfo(par.Parent, extraInfoMatching);
                    }
                    else
                    {
                        if (sender is GroupExpanderListItemModel item)
                        {
                            //check if expander is selected
                            item.ExtraInfoRight = item.Items.OfType<GroupExpanderListItemModel>().Any(ge => !string.IsNullOrEmpty(ge.ExtraInfoRight)) ?
                                Resource.Selected : string.Empty;
                        }
                    }
                }
            }
        }
    }
}
