/*
 * Desktop file service over System.IO. It reads and writes whole text or binary files, appends
 * text and maps path extensions to FileExtension. Write failures are logged with the path through
 * NLog and then rethrown unchanged. Loads check that the file exists first and throw an
 * IOException carrying a resource message when it is missing. Only IOException is caught, so
 * exceptions such as UnauthorizedAccessException pass through without being logged.
 */
using System;
using System.IO;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using NLog;

namespace BrabeTia.Desktop.Services
{
    public class FileDesktopService
        : IFileService
    {
        private readonly Logger _logger;
        public FileDesktopService()
        {
            _logger = LogManager.GetCurrentClassLogger();
        }

        public void Append(string filePath, string text)
        {
            try
            {
                // AppendText creates the file if it is missing, and otherwise adds the text at the
                // end.
                var sw = File.AppendText(filePath);
                sw.Write(text);
                sw.Close();
            }
            catch (IOException)
            {
                _logger.Error("Cannot append. Path to file " + filePath);
                throw;
            }
        }

        public byte[] LoadBinaryFile(string path)
        {
            // The existence check lets a missing file be logged with its path. A file removed
            // after the check still makes ReadAllBytes throw its own exception.
            if (!File.Exists(path))
            {
                _logger.Error("Cannot load binary file. Path to file " + path);
                throw new IOException(Resource.FileDoesNotExist);
            }

            return File.ReadAllBytes(path);
        }


        /// <summary>
        /// Virtual, so a subclass can replace how text files are read.
        /// </summary>
        public virtual string LoadTextFile(string path)
        {
            if (!File.Exists(path))
            {
                _logger.Error("Cannot load text file. Path to file " + path);
                throw new IOException(Resource.FileDoesNotExist);
            }

            return File.ReadAllText(path);
        }

        public void SaveBinaryFile(string path, byte[] data)
        {
            try
            {
                // WriteAllBytes creates the file or overwrites it completely.
                File.WriteAllBytes(path, data);
            }
            catch (IOException)
            {
                _logger.Error("Cannot save binary file. Path to file " + path);
                throw;
            }
        }

        public void SaveTextFile(string path, string data)
        {
            try
            {
                File.WriteAllText(path, data);
            }
            catch (IOException)
            {
                _logger.Error("Cannot save text file. Path to file " + path);
                throw;
            }
        }

        public FileExtension GetExtensionFromPath(string path)
        {
            // Lower-cased so ".XML" and ".xml" map to the same type; unknown or empty extensions
            // give FileExtension.Unknown.
            var fileExt = Path.GetExtension(path).ToLower();

            return !FileExtensions.StringToType.ContainsKey(fileExt)
                ? FileExtension.Unknown
                : FileExtensions.StringToType[fileExt];
        }

        public DateTime GetLastWriteTime(string path)
        {
            // For a path that does not exist, File.GetLastWriteTime returns a placeholder time
            // instead of throwing.
            return File.GetLastWriteTime(path);
        }
    }
}
