/*
 * Extends the MvvmCross navigation service and passes the navigation cache and view model loader
 * to the base class. Both Close overloads await the base implementation and return its result
 * unchanged.
 */
using MvvmCross.Navigation;
using MvvmCross.ViewModels;
using NLog;
using System.Threading;
using System.Threading.Tasks;

namespace VALNOTEC.Config.Two.Core.Services
{
    public class NavigationService : MvxNavigationService
    {
        /// <summary>
        /// NLog logger named after this class, created once per instance.
        /// </summary>
        private Logger _logger;

        public NavigationService(IMvxNavigationCache navigationCache, IMvxViewModelLoader viewModelLoader):base(navigationCache, viewModelLoader)
        {
            _logger = NLog.LogManager.GetCurrentClassLogger();
        }

        public override async Task<bool> Close(IMvxViewModel viewModel, CancellationToken cancellationToken = new CancellationToken())
        {
            return await base.Close(viewModel, cancellationToken);
        }

        public override async Task<bool> Close<TResult>(IMvxViewModelResult<TResult> viewModel, TResult result, CancellationToken cancellationToken = new CancellationToken())
        {
            return await base.Close(viewModel, result, cancellationToken);
        }
    }
}
