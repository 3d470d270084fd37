/*
 * Checks a web service for a newer application version and downloads it. IsNewerVersionAvailable
 * fetches VersionBaseInfo once and caches it in _versionBaseInfo. Update, SkipVersion and
 * GetAvaliableVersion all use that cached object, so the check must run first. Update stores the
 * downloaded file in a Versions folder under application data and publishes an
 * UpdateApplicationMessage with its path; any failure there is logged and reported as false.
 */
using System;
using System.IO;
using System.Linq;
using System.Net.Http.Headers;
using System.Reflection;
using System.Threading.Tasks;
using GaltaLio.Models;
using GaltaLio.Services;
using GaltaLio.Services.HttpService;
using GaltaLio.Services.HttpService.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using NLog;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Desktop.Services.UpdateService
{
    public class UpdateDesktopService : IUpdateService
    {
        public async Task<bool> Update()
        {
            try
            {
                // The server picks the file by the cached version id sent in a versionId header.
                // If the check has not run, _versionBaseInfo is null, and the resulting exception
                // is caught below, so Update returns false.
                var response = 
                    await _httpService.GetAsync(
                        $"Application/DownloadVersion", 
                        new[] {new HttpHeader
                        {
                            Name = "versionId",
                            Value = _versionBaseInfo.Id.ToString()
                        }});

                var header = response.ContentHeaders.SingleOrDefault(e => e.Name == "Content-Disposition")?.Value.ToString();
                
                var contentDisposition = ContentDispositionHeaderValue.Parse(header);

                const string folder = "Versions";

                var directoryPath = Path.Combine(
                    Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                    Assembly.GetEntryAssembly().GetName().Name,
                    folder);

                // Only the last path segment of the server-supplied name is kept, and empty, "."
                // or ".." names are refused.
                var fileName = Path.GetFileName(contentDisposition.FileName);

                if (string.IsNullOrEmpty(fileName) || fileName == "." || fileName == "..")
                {
                    throw new InvalidOperationException("Invalid update file name.");
                }

                var fullPath = Path.Combine(directoryPath, fileName);

                // The directory prefix ends with a separator so a sibling folder cannot match.
                // With directory ...\Versions, a path under ...\Versions2 fails because the prefix
                // is ...\Versions\.
                var directoryFullPath = Path.GetFullPath(directoryPath)
                    .TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;

                if (!Path.GetFullPath(fullPath).StartsWith(directoryFullPath, StringComparison.OrdinalIgnoreCase))
                {
                    throw new InvalidOperationException("Invalid update file name.");
                }

                Directory.CreateDirectory(directoryPath);

                _fileService.SaveBinaryFile(fullPath, response.RawBytes);

                // Subscribers receive the saved file's path; this method does not start the file.
                _messenger.Publish(new UpdateApplicationMessage(this, fullPath));

                return true;
            }
            catch (Exception ex)
            {
                _logger.Error(ex.Message);
                return false;
            }
        }

        /// <summary>
        /// With isSkipVersion set, the answer is false when the stored skip version equals the
        /// server's number.
        /// </summary>
        public bool IsNewerVersionAvailable(bool isSkipVersion)
        {
            if (_versionBaseInfo == null)
            {
                // Fetched once per service instance; later calls reuse the cached info even if the
                // server's version changes.
                _versionBaseInfo = _httpService.Get<VersionBaseInfo>("Application/GetCurrentVersion");
            }

            if (_versionBaseInfo == null)
            {
                return false;
            }

            var newVersionNumberString = _versionBaseInfo?.Number;

            var currentVersionNumberString = _applicationService.GetVerion();

            var skipVersion = _appConfigurationService.GetSkipVersion();

            if (isSkipVersion && skipVersion == newVersionNumberString)
            {
                return false;
            }

            return IsNewerVersionAvailable(currentVersionNumberString, newVersionNumberString);
        }

        public bool IsNewerVersionAvailable(string currentVersion, string newVersion)
        {
            var newVersionNumbers = newVersion?.Split('.');
            var currentVersionNumbers = currentVersion?.Split('.');

            if (newVersionNumbers == null || newVersionNumbers.Length != 4
                || currentVersionNumbers == null || currentVersionNumbers.Length != 4)
            {
                return false;
            }

            for (int i = 0; i < 4; i++)
            {
                int newVersionNumber = int.Parse(newVersionNumbers[i]);
                int currentVersionNumber = int.Parse(currentVersionNumbers[i]);

                if (newVersionNumber != currentVersionNumber)
                {
                    return newVersionNumber > currentVersionNumber;
                }
            }

            return false;
        }

        /// <summary>
        /// Marks the cached server version number as skipped and saves the configuration; the
        /// version check must have run first.
        /// </summary>
        public void SkipVersion()
        {
            _appConfigurationService.SetSkipVersion(_versionBaseInfo.Number);
            _appConfigurationService.SaveConfiguration();
        }

        public string GetAvaliableVersion()
        {
            return _versionBaseInfo?.Number;
        }

        private readonly IHttpService _httpService;
        private readonly IApplicationService _applicationService;
        private readonly IAppConfigurationService _appConfigurationService;
        private readonly IFileService _fileService;
        private readonly IMvxMessenger _messenger;

        private VersionBaseInfo _versionBaseInfo;

        private readonly Logger _logger;

        public UpdateDesktopService(
            IHttpService httpService,
            IApplicationService applicationService,
            IAppConfigurationService appConfigurationService,
            IFileService fileService,
            IMvxMessenger messenger
            )
        {
            _httpService = httpService;
            _applicationService = applicationService;
            _appConfigurationService = appConfigurationService;
            _fileService = fileService;
            _messenger = messenger;
            _logger = LogManager.GetCurrentClassLogger();
        }
    }
}
