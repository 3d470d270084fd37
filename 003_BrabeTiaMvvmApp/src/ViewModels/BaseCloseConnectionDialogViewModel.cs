/*
 * Dialog base whose CloseConnection ends the connection only when the configured connection type
 * is the OSM server, and discards any error from doing so. CloseConnection is async void, so
 * callers get control back at the first await and cannot observe when ending finishes.
 */
using GaltaLio.Domain.Connection;
using GaltaLio.Services;
using MvvmCross;
using System.Threading.Tasks;

namespace BrabeTia.MvvmApp.ViewModels
{
    public abstract class BaseCloseConnectionDialogViewModel<TParameter, TResult> : BaseDialogViewModel<TParameter, TResult>
    {
        public BaseCloseConnectionDialogViewModel()
        {
        }

        public async void CloseConnection()
        {
            if (Mvx.IoCProvider.Resolve<IAppConfigurationService>().GetConnectionType() == ConnectionType.OsmServer)
            {
                var connectionService = Mvx.IoCProvider.Resolve<IConnectionService>();

                try
                {
                    // Task.Run moves the EndConnection call off the calling thread; the empty
                    // catch swallows whatever it throws.
                    await Task.Run(() => { connectionService.EndConnection(true); });
                }
                catch
                {
                // do nothing
                }
            }
        }
    }
}
