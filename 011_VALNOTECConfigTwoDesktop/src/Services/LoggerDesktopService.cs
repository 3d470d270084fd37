/*
 * Configures NLog to write Info through Fatal entries to a new timestamped file. The file sits in
 * a Logs folder under application data, inside a folder named after the entry assembly. Every line
 * passes through the registered "Encrypt" layout renderer.
 */
using System;
using System.IO;
using System.Reflection;
using BrabeTia.Desktop.Utils;
using GaltaLio.Services;
using NLog;
using NLog.Config;
using NLog.Layouts;
using NLog.Targets;

namespace VALNOTEC.Config.Two.Desktop.Services
{
    public class LoggerDesktopService : ILoggerService
    {
        /// <summary>
        /// Stays null until Prepare runs, so GetLoggerFilePath returns null before then.
        /// </summary>
        private string _pathToFile;

        public void Prepare()
        {
            var configuration = new LoggingConfiguration();

            var directoryPath = Path.Combine(
                Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                Assembly.GetEntryAssembly().GetName().Name,
                "Logs");

            Directory.CreateDirectory(directoryPath);

            _pathToFile = Path.Combine(directoryPath, $"{DateTime.Now:yyyy-MM-dd_HH-mm-ss}.log");

            var layoutRendererDefinition = typeof(EncryptLayoutRendererWrapper);
            // The renderer must be registered under "Encrypt" before the layout below refers to
            // ${encrypt:...}.
            LogManager.Setup().SetupExtensions(s => s.RegisterLayoutRenderer("Encrypt", layoutRendererDefinition));

            var fileTarget = new FileTarget("logfile")
            {
                FileName = _pathToFile,
                MaxArchiveFiles = 9,
                Layout = "${encrypt:${longdate}|${uppercase:${level}}|${logger:shortName=true}| ${message}}"
            };

            configuration.AddRule(LogLevel.Info, LogLevel.Fatal, fileTarget);

            LogManager.Configuration = configuration;
        }

        public string GetLoggerFilePath() => _pathToFile;

        public bool IsLoggingToFile() => true;
    }
}
