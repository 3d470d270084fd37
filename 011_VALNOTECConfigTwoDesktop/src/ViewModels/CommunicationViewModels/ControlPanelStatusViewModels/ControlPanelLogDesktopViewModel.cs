/*
 * Desktop view model for the monitor log panel. It saves the stored events to a file on demand,
 * can stream each incoming event to a chosen file, and imports a device status log for replay.
 * Toggling IsFileLogging drives LogToFileChanged, which asks for a path and opens an append-mode
 * writer, or closes the writer when logging is switched off. ReceivedLogEvent, subscribed on the
 * main thread, passes each event to LogEventToFile before the base handling, and the chosen file's
 * extension selects CSV or plain-text lines.
 */
using System;
using System.IO;
using System.Text;
using System.Threading.Tasks;
using BrabeTia.Desktop.Extensions;
using BrabeTia.Desktop.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ViewModels;
using VALNOTEC.Config.Two.Desktop.Services.DebugService;
using SelriRix.Core.Messages.ControlPanelStateMessages;
using MvvmCross.Plugin.Messenger;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Logs;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;

namespace VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.ControlPanelStatusViewModels
{
    public class ControlPanelLogDesktopViewModel : ControlPanelLogBaseViewModel
    {
        private string _fileLogPath;
        private bool _isDebugMode;
        private readonly IWindowsDialogService _windowsDialogService;
        private readonly IDebugService _debugService;
        private readonly IFileService _fileService;
        private string _selectedFileExtension;
        private FileStream _fileLogStream;
        private StreamWriter _fileLogWriter;
        /// <summary>
        /// Starts false; the nullable value counts as on only when it is exactly true.
        /// </summary>
        private bool? _isFileLogging = false;

        public bool? IsFileLogging
        {
            get => _isFileLogging;
            set
            {
                // LogToFileChanged runs on every assignment, whether or not the value changed, and
                // may itself set the property back to false.
                SetProperty(ref _isFileLogging, value);
                LogToFileChanged();
            }
        }

        public string FileLogPath
        {
            // Only the file name is exposed for display; the full path stays in _fileLogPath,
            // which the writer logic uses.
            get => Path.GetFileName(_fileLogPath);
            set => SetProperty(ref _fileLogPath, value);
        }

        public bool IsDebugMode
        {
            get => _isDebugMode;
            set => SetProperty(ref _isDebugMode, value);
        }

        /// <summary>
        /// Dialog filters that offer CSV and LOG output.
        /// </summary>
        private string[] LogFilters => new[] { Resource.FileFilterCSV, Resource.FileFilterLOG };

        public ControlPanelLogDesktopViewModel(IWindowsDialogService windowsDialogService, IFileService fileService, IDebugService debugService, IMonitorService monitorService) : base(monitorService)
        {
            _windowsDialogService = windowsDialogService;
            _debugService = debugService;
            _fileService = fileService;
            // A strong reference keeps the subscription alive for the view model's lifetime, and
            // handlers run on the main thread.
            _messenger.SubscribeOnMainThread<ReceivedSingleEventMessage>(ReceivedLogEvent, MvxReference.Strong);
            // CSV is the format until a file is chosen.
            _selectedFileExtension = FileExtensions.TypeToString[FileExtension.Csv];
        }

        public void SaveToFileCommand()
        {
            string path = "";
            try
            {
                path = _windowsDialogService.GetPathToFileSave(LogFilters, "csv", DefaultSaveFileName);
                // A null path means the dialog was cancelled, so nothing is written.
                if (path == null)
                {
                    return;
                }

                // The chosen file's extension, including its dot, sets the line format for this
                // save and for later file logging.
                _selectedFileExtension = new FileInfo(path).Extension;
                // Only events flagged SaveToFile are written, one line each, and the whole text
                // overwrites the file.
                var sel = MonitorService.GetLogEvents(e => e.SaveToFile);
                StringBuilder sb = new StringBuilder();
                foreach (var ev in sel)
                {
                    sb.AppendLine(LogEventToString(ev, _selectedFileExtension));
                }

                _fileService.SaveTextFile(path, sb.ToString());
            }
            catch (Exception e)
            {
                _logger.Info(string.Format("Error saving file {0}. Error: {1}", path, e));
                // The template's {1} receives the path and {2} the error message.
                string content = Resource.CanNotSaveFileTemplate.Replace("{1}", path).Replace("{2}", e.Message);
                ActionDisplayError?.Invoke(content);
            }
        }

        protected override void ReceivedLogEvent(ReceivedSingleEventMessage message)
        {
            // The event is written to the file before the base handler runs; with logging off it
            // passes straight through.
            if (IsFileLogging == true)
            {
                LogEventToFile(message.LogEvent);
            }

            base.ReceivedLogEvent(message);
        }

        private void LogToFileChanged()
        {
            if (IsFileLogging == true)
            {
                try
                {
                    // The dialog result goes through FileLogPath so the display updates; a
                    // cancelled dialog leaves it null or empty.
                    FileLogPath = _windowsDialogService.GetPathToFileSave(LogFilters, "csv", DefaultSaveFileName);
                    if (string.IsNullOrEmpty(_fileLogPath))
                    {
                        FileLogPath = string.Empty;
                        // Setting false re-enters LogToFileChanged through the setter and takes
                        // the close branch, which finds no writer and clears the path again.
                        IsFileLogging = false;
                        return;
                    }

                    _selectedFileExtension = new FileInfo(_fileLogPath).Extension;
                    // OpenOrCreate followed by a seek to the end appends to an existing log
                    // instead of truncating it; FileShare.Read lets other programs read the file
                    // while it is open.
                    _fileLogStream = File.Open(_fileLogPath, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read);
                    _fileLogStream.Seek(0, SeekOrigin.End);
                    // AutoFlush pushes each line out as soon as it is written.
                    _fileLogWriter = new StreamWriter(_fileLogStream, Encoding.UTF8)
                    {
                        AutoFlush = true
                    };
                }
                catch (Exception e)
                {
                    _logger.Error(string.Format("Cannot open monitor file logger ({0})", e));
                    string content = Resource.CanNotSaveFileTemplate.Replace("{1}", "").Replace("{2}", e.Message);
                    ActionDisplayError.Invoke(content);
                    // Clearing the path and switching logging off re-enters this method in its
                    // close branch.
                    FileLogPath = string.Empty;
                    IsFileLogging = false;
                }
            }
            else
            {
                try
                {
                    // Closing the writer also closes its underlying stream; the null-conditional
                    // stream calls that follow tolerate this.
                    _fileLogWriter?.Close();
                    _fileLogWriter?.Dispose();
                    _fileLogWriter = null;
                    _fileLogStream?.Close();
                    _fileLogStream?.Dispose();
                    return;
                }
                catch (Exception e)
                {

                    _logger.Error(string.Format("Cannot close monitor file logger {0}", e));
                }
                finally
                {
                    // Runs after both the return and the error path, so the displayed path is
                    // cleared whenever logging stops.
                    FileLogPath = string.Empty;
                }
            }
        }

        public async void ImportLogCommand()
        {
            // A null path means the user cancelled the dialog.
            string path = _windowsDialogService.GetPathToFileOpen(new[] { "Log files (*.log)|*.log" }, "log", string.Empty);
            if (path == null)
            {
                return;
            }

            try
            {
                // Live listening stops and the current log is cleared before the imported data is
                // fed in.
                _messenger.Publish(new StopListeningMessage(this));
                ClearCommand();
                var rawData = _fileService.LoadBinaryFile(path);
                // The file bytes are decoded as UTF-8 before parsing.
                var fileDataText = GaltaLio.Utils.Converters.ToUTF8String(rawData);
                var debugLogFile = _debugService.ParseDeviceStatusLog(fileDataText);
                MonitorService.FeedRawData(debugLogFile);
                // First pass: each event is published only as a monitor event, with the final
                // argument true.
                await MonitorService.ForceConsumeEvents(
                    monitorEvent => { _messenger.Publish(new ReceivedMonitorEventMessage(this, monitorEvent)); },
                    monitorEvent => { }, true);

                // Second pass: the text is parsed and fed again, and each event is published both
                // as a monitor event and as a single event, so it reaches ReceivedLogEvent and, if
                // file logging is on, the log file.
                debugLogFile = _debugService.ParseDeviceStatusLog(fileDataText);
                MonitorService.FeedRawData(debugLogFile);
                await MonitorService.ForceConsumeEvents(
                    monitorEvent => { _messenger.Publish(new ReceivedMonitorEventMessage(this, monitorEvent)); },
                    monitorEvent => { _messenger.Publish(new ReceivedSingleEventMessage(this, monitorEvent)); }, false);
            }
            catch (Exception e)
            {
                // Import errors are only logged; the user is not shown a message.
                _logger.Info(string.Format("Error during import log. Error: {0}", e));
            }
        }

        public void LogEventToFile(LogEvent e)
        {
            // Events without the SaveToFile flag are skipped, as is every event while no writer is
            // open.
            if (e.SaveToFile && _fileLogWriter != null)
            {
                try
                {
                    if (_fileLogWriter != null && _fileLogWriter.BaseStream.CanWrite)
                    {
                        // Task.WaitAll blocks the calling thread until the line is written, which
                        // keeps lines in arrival order.
                        Task.WaitAll(_fileLogWriter.WriteLineAsync(LogEventToString(e, _selectedFileExtension)));
                    }
                }
                catch (Exception ex)
                {
                    _logger.Error(ex.InnerException);
                }
            }
        }

        private string LogEventToString(LogEvent logEvent, string extension)
        {
            // Only an extension that maps to Csv produces CSV lines, as with the CSV extension set
            // in the constructor; any other or unmapped extension falls back to ToString.
            if (FileExtensions.StringToType.ContainsKey(extension) && FileExtensions.StringToType[extension] == FileExtension.Csv)
            {
                return logEvent.ToStringCSV();
            }
            return logEvent.ToString();
        }
    }
}
