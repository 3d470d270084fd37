// Stand-in for MvvmCross.Base.IMvxMainThreadAsyncDispatcher, with a default that runs the action inline
// (a platform registers its own UI-thread dispatcher in its place).
using System;
using System.Threading.Tasks;

namespace MvvmCross.Base
{
    public interface IMvxMainThreadAsyncDispatcher
    {
        Task ExecuteOnMainThreadAsync(Action action, bool maskExceptions = true);
        Task ExecuteOnMainThreadAsync(Func<Task> action, bool maskExceptions = true);
    }

    /// <summary>Runs the action at once on the calling thread; with maskExceptions a failure is swallowed.</summary>
    public class MvxInlineMainThreadDispatcher : IMvxMainThreadAsyncDispatcher
    {
        public Task ExecuteOnMainThreadAsync(Action action, bool maskExceptions = true) =>
            ExecuteOnMainThreadAsync(() => { action(); return Task.CompletedTask; }, maskExceptions);

        public async Task ExecuteOnMainThreadAsync(Func<Task> action, bool maskExceptions = true)
        {
            try
            {
                await action();
            }
            catch (Exception) when (maskExceptions)
            {
            }
        }
    }
}
