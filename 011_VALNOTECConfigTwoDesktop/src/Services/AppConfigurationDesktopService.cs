/*
 * Keeps the desktop application's settings in a JSON file named Settings.set, inside a
 * per-application folder under the user's roaming application data. The constructor installs
 * built-in defaults, ensures the folder exists and then tries to load the file, calling
 * ResetConfiguration when loading fails. Before saving, PrepareConfiguration lets message
 * subscribers update the settings object and copies the first window's position and size into it.
 * SaveConfiguration then serializes that object, formats the text and overwrites the file. The
 * connection name getters use the saved connection type and Id to find a port name among the saved
 * connection lists.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Services;
using VALNOTEC.Config.Two.Desktop.Models;
using MvvmCross;
using GaltaLio.Domain.Connection;
using GaltaLio.Utils;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Desktop.Services
{
    public class AppConfigurationDesktopService : AppConfigurationBaseService
    {
        private readonly IFileService _fileService;
        private readonly ISerializeService _serializeService;
        private readonly string _pathToConfigurationFile;

        /// <summary>
        /// Typed view of the shared _baseConfig; it evaluates to null if the held object is not an
        /// AppConfigurationDesktop.
        /// </summary>
        private AppConfigurationDesktop _appConfigurationDesktopInstance => _baseConfig as AppConfigurationDesktop;

        /// <summary>
        /// GetEntryAssembly can return null, for example when the code is hosted by a test runner,
        /// so the literal fallback keeps the settings folder path valid.
        /// </summary>
        private static string AssemblyName => Assembly.GetEntryAssembly()?.GetName().Name ?? "VALNOTEC.Config.Two.Desktop";

        private static string PathToDirectory => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
            AssemblyName);

        public AppConfigurationDesktopService(IFileService fileService, ISerializeService serializeService)
        {
            _fileService = fileService;
            _serializeService = serializeService;
            // Defaults are installed first so a configuration object exists before loading; a
            // successful LoadConfiguration replaces it.
            _baseConfig = GetBaseConfiguration();
            // CreateDirectory does nothing if the folder already exists; it must run before the
            // file path is used for saving.
            Directory.CreateDirectory(PathToDirectory);
            _pathToConfigurationFile = Path.Combine(PathToDirectory, "Settings.set");
            LoadConfiguration();
        }

        public override string GetConnectionName()
        {
            // If deserialization left no configuration, ResetConfiguration is called before any
            // field is read.
            if (_baseConfig == null)
            {
                ResetConfiguration();
            }

            // Direct connections use no named port, so callers receive null.
            if (_baseConfig.ConnectionType == ConnectionType.Direct)
            {
                return null;
            }

            ConnectionWithPortBase connection = null;
            // Each known type searches its own list for the entry whose Id equals the saved
            // ConnectionId. SingleOrDefault gives null when none matches and throws if several
            // share that Id. Any other type leaves connection null.
            switch (_baseConfig.ConnectionType)
            {
                case ConnectionType.GdProg:
                    connection = _appConfigurationDesktopInstance.GdProgConnections.SingleOrDefault(e => e.Id.Equals(_appConfigurationDesktopInstance.ConnectionId));
                    break;
                case ConnectionType.SpProg:
                    connection = _appConfigurationDesktopInstance.SpProgConnections.SingleOrDefault(e => e.Id.Equals(_appConfigurationDesktopInstance.ConnectionId));
                    break;
                case ConnectionType.MiniProg:
                    connection = _appConfigurationDesktopInstance.MiniProgConnections.SingleOrDefault(e => e.Id.Equals(_appConfigurationDesktopInstance.ConnectionId));
                    break;
            }

            // Null when no entry matched or the matched entry has no port.
            return connection?.Port?.Name;
        }

        public override string GetInformationConnectionName()
        {
            if (_baseConfig == null)
            {
                ResetConfiguration();
            }

            if (_baseConfig.ConnectionType != ConnectionType.SpProg)
            {
                // Every type except SpProg has a single port, so the regular connection name is
                // reused.
                return GetConnectionName();
            }

            // SpProg connections have a separate information port, which the other types lack.
            var connection = _appConfigurationDesktopInstance.SpProgConnections.SingleOrDefault(e => e.Id.Equals(_appConfigurationDesktopInstance.ConnectionId));
            return connection?.InformationPort?.Name;
        }

        public override void PrepareConfiguration()
        {
            // Subscribers receive the configuration object before the window values are written,
            // so they can store their own state in it; resolving the messenger needs the MvvmCross
            // IoC container to be set up.
            Mvx.IoCProvider.Resolve<IMvxMessenger>().Publish(new PrepareAppConfigurationMessage(this, _appConfigurationDesktopInstance));
            // Windows[0] is the first window in the application's window collection; its current
            // Left, Top, Width and Height are stored as they are, plus a flag for the maximized
            // state.
            var top = System.Windows.Application.Current.Windows[0];
            _appConfigurationDesktopInstance.WindowLeft = top.Left;
            _appConfigurationDesktopInstance.WindowTop = top.Top;
            _appConfigurationDesktopInstance.WindowWidth = top.Width;
            _appConfigurationDesktopInstance.WindowHeight = top.Height;
            _appConfigurationDesktopInstance.WindowMaximized = top.WindowState == System.Windows.WindowState.Maximized;
        }

        protected override void LoadConfiguration()
        {
            try
            {
                // Any failure, such as a missing file, unreadable text or invalid JSON, lands in
                // the catch and resets to defaults instead of propagating.
                var jsonData = _fileService.LoadTextFile(_pathToConfigurationFile);
                _baseConfig = _serializeService.Deserialize<AppConfigurationDesktop>(jsonData);
            }
            catch
            {
                ResetConfiguration();
            }
        }

        public override void SaveConfiguration()
        {
            // Base work runs before serialization, so anything it changes is included in the
            // written file.
            base.SaveConfiguration();
            // Serialize returns object; the cast expects the serializer to produce JSON text.
            var json = (string)_serializeService.Serialize(_appConfigurationDesktopInstance);
            // The formatted text overwrites the whole Settings.set file.
            var formatted = Functions.FormatOutput(json);
            _fileService.SaveTextFile(_pathToConfigurationFile, formatted);
        }

        /// <summary>
        /// The setter and the getter below cast _baseConfig on each call instead of using the typed
        /// property; both expect a desktop configuration to be held.
        /// </summary>
        public override void SetSkipVersion(string number)
        {
            (_baseConfig as AppConfigurationDesktop).SkipVersion = number;
        }

        public override string GetSkipVersion()
        {
            return (_baseConfig as AppConfigurationDesktop).SkipVersion;
        }

        /// <summary>
        /// Defaults take the language from the current thread culture and an SpProg connection.
        /// </summary>
        public override AppConfigurationBase GetBaseConfiguration() => new AppConfigurationDesktop
        {
            LanguageShortcut = Thread.CurrentThread.CurrentCulture.Name,
            ConnectionType = ConnectionType.SpProg,
            WindowWidth = 1200,
            WindowHeight = 700,
            WindowLeft = 160,
            WindowTop = 175,
            MonitorWindowLeft = 160,
            MonitorWindowTop = 175,
            MonitorWindowWidth = 800,
            MonitorWindowHeight = 640,
            MonitorSplitterColumnsWidth = 250,
            MonitorSplitterRowsHeight = 310,
            HistoryWindowLeft = 160,
            HistoryWindowTop = 175,
            HistoryWindowWidth = 1000,
            HistoryWindowHeight = 600
        };
    }
}
