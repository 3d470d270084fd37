/*
 * Edits the desktop list of saved connections. At construction it loads the SpProg, GdProg and
 * MiniProg lists from the desktop app configuration into one ConnectionsGroup and restores which
 * entry was selected. On save it splits the group back into the three typed lists by runtime type,
 * records the selected connection's Id and Type, persists the configuration and closes. Both
 * directions call SetDependent after touching the configuration.
 */
using System;
using System.Linq;
using GaltaLio.Domain.Connection;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Core.ViewModels.AddConnectionViewModels;
using VALNOTEC.Config.Two.Desktop.Models;
using MvvmCross;

namespace VALNOTEC.Config.Two.Desktop.ViewModels
{
    public class ConnectionSettingsDesktopViewModel : ConnectionSettingsBaseViewModel
    {
        private readonly IAppConfigurationService _appConfigurationService;

        /// <summary>
        /// Resolved from the IoC container on every access, so every use shares the same registered
        /// singleton dialog.
        /// </summary>
        protected override AddConnectionBaseViewModel AddConnectionViewModel => Mvx.IoCProvider.GetSingleton<IAddConnectionViewModel>() as AddConnectionBaseViewModel;

        public ConnectionSettingsDesktopViewModel(IAppConfigurationService appConfigurationService) : base(appConfigurationService)
        {
            _appConfigurationService = appConfigurationService;
            // Calling this from the constructor relies on the override being sealed: no further
            // subclass override can run before that subclass is constructed.
            InitializeAppConfiguration();
        }

        /// <summary>
        /// When the stored configuration is not the desktop type, only the base save runs and the
        /// dialog stays open. Otherwise the typed lists are fully replaced from ConnectionsGroup,
        /// and the selection is written before SaveConfiguration so that it is included in the
        /// persisted data.
        /// </summary>
        public override async void SaveConfigurationCommand()
        {
            base.SaveConfigurationCommand();

            var configuration = _appConfigurationService.GetConfiguration() as AppConfigurationDesktop;
            if (configuration == null) return;

            configuration.SpProgConnections =
                ConnectionsGroup.Where(e => e is SpProgConnection).Cast<SpProgConnection>().ToList();
            configuration.GdProgConnections =
                ConnectionsGroup.Where(e => e is GdProgConnection).Cast<GdProgConnection>().ToList();
            configuration.MiniProgConnections =
                ConnectionsGroup.Where(e => e is MiniProgConnection).Cast<MiniProgConnection>().ToList();
            
            SaveSelectedItem(configuration);

            _appConfigurationService.SaveConfiguration();
            _appConfigurationService.SetDependent();
            await CloseCommand();
        }

        /// <summary>
        /// Uses the first connection flagged IsSelected. With none selected, the id is reset to its
        /// default and the type to None, so no stale selection survives a save.
        /// </summary>
        private void SaveSelectedItem(AppConfigurationDesktop configuration)
        {
            var selectedItem = ConnectionsGroup.FirstOrDefault(c => c.IsSelected);
            if (selectedItem != null)
            {
                configuration.ConnectionId = selectedItem.Id;
                configuration.ConnectionType = selectedItem.Type;
            }
            else
            {
                configuration.ConnectionId = default;
                configuration.ConnectionType = ConnectionType.None;
            }
        }

        protected sealed override void InitializeAppConfiguration()
        {
            base.InitializeAppConfiguration();

            var configuration = _appConfigurationService.GetConfiguration() as AppConfigurationDesktop;
            if (configuration == null) return;

            // Fills the group in a fixed order: SpProg, then GdProg, then MiniProg. The index used
            // for selection below depends on this order.
            foreach (var spProgConnection in configuration.SpProgConnections)
            {
                ConnectionsGroup.Add(spProgConnection);
            }
            foreach (var gdProgConnection in configuration.GdProgConnections)
            {
                ConnectionsGroup.Add(gdProgConnection);
            }
            foreach (var miniProgConnection in configuration.MiniProgConnections)
            {
                ConnectionsGroup.Add(miniProgConnection);
            }

            ValidateGroup();

            // The saved selection is matched by Id. SingleOrDefault throws if two connections
            // share that Id; no match leaves nothing selected.
            var selectedItem = ConnectionsGroup.SingleOrDefault(e => e.Id.Equals(configuration.ConnectionId));
            if (selectedItem != null)
            {
                SetSelectedIndex(ConnectionsGroup.IndexOf(selectedItem), true);
            }

            _appConfigurationService.SetDependent();
        }
    }
}
