/*
 * Desktop layer over an events-history view model that moves log events between the screen and
 * files picked through a Windows dialog. Import calls ClearCommand, then either parses a CSV file
 * line by line or decrypts an ELG file with AES-256 and hands the text to GetDataFromLogFile. If
 * anything throws, the events captured before clearing are added back and an info dialog is shown.
 * Save writes encrypted ELG, CSV or plain text, chosen by the extension of the picked path. The
 * remaining commands toggle the chart, forward chart operations and show or hide the extra
 * buttons.
 */
using BrabeTia.Desktop.Services;
using BrabeTia.MvvmApp.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using GaltaLio.Domain.Monitor;
using GaltaLio.Interfaces.SerialPort;
using GaltaLio.Models;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Services.HistoryService;
using GaltaLio.Services.LogService;
using MvvmCross;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;

namespace VALNOTEC.Config.Two.Desktop.ViewModels.CommunicationViewModels.EventsHistoryViewModels
{
	public class EventsHistoryDesktopViewModel : EventsHistoryViewModelBase
	{
		private readonly IWindowsDialogService _windowsDialogService;
		private readonly IFileService _fileService;
		private readonly ICryptographyService _cryptographyService;

		/// <summary>
		/// A new array is built on each access, and its order is the order the open dialog lists
		/// the filters.
		/// </summary>
		private string[] ReadFilters => new string[]
		{
			Resource.FileFilterHistory,
			Resource.FileFilterELG,
			Resource.FileFilterCSV
		};

		private string[] SaveFilters => new string[]
		{
			Resource.FileFilterELG,
			Resource.FileFilterCSV,
			Resource.FileFilterLOG
		};

		private bool _isExtraButtonsVisible;
		public bool IsExtraButtonsVisible
		{
			get => _isExtraButtonsVisible;
			set => SetProperty(ref _isExtraButtonsVisible, value);
		}

		public EventsHistoryDesktopViewModel(
			IAppConfigurationService appConfigurationService,
			ILogService logService,
			IHistoryService historyService,
			IWindowsDialogService windowsDialogService,
			IMonitorService monitorService,
			IFileService fileService,
			ISerialPortChecker serialPortChecker,
			ICryptographyService cryptographyService,
			IDeviceService deviceService) : base(appConfigurationService, logService, serialPortChecker, historyService, monitorService, deviceService)
		{
			_windowsDialogService = windowsDialogService;
			_fileService = fileService;
			_cryptographyService = cryptographyService;
		}

		/// <summary>
		/// A null path from the dialog ends the command with nothing changed.
		/// </summary>
		public async void ImportFromFileCommand()
		{
			var path = _windowsDialogService.GetPathToFileOpen(ReadFilters, "elg");

			if (path == null)
				return;

			await ImportFromFile(path);
		}

		public async Task ImportFromFile(string filePath)
		{
			// Counts CSV lines handed to FromStringCSV and is reported in the error log. It is
			// post-incremented in the call, so the first line is parsed with index 0 and indexLine
			// is already 1 while it is being parsed.
			var indexLine = 0;
			// Snapshot taken before ClearCommand so the catch block can put the previous events
			// back.
			var tmpLogEvents = LogEvents.ToArray();

			var fileInfo = new FileInfo(filePath);
			var extension = fileInfo.Extension.ToLower();

			try
			{
				ClearCommand();

				// Any extension other than CSV or ELG reaches neither branch, so the list stays as
				// ClearCommand left it.
				if (extension == FileExtensions.TypeToString[FileExtension.Csv])
				{
					// RemoveEmptyEntries drops blank lines, so an empty trailing newline creates
					// no event.
					var stringLines = _fileService.LoadTextFile(filePath).Split(new string[] { "\n" }, StringSplitOptions.RemoveEmptyEntries);
					foreach (var stringLine in stringLines)
					{
						// The per-line try skips and logs a row that throws, so one bad row does
						// not abort the import. A null result is skipped silently.
						try
						{
							var logEvent = LogEvent.FromStringCSV(stringLine, indexLine++);
							if (logEvent == null)
								continue;

							LogEvents.Add(logEvent);
						}
						catch
						{
							_logger.Warn($"Cannot deserialize {stringLine}");
						}
					}
				}
				else if (extension == FileExtensions.TypeToString[FileExtension.Elg])
				{
					var tmpBytes = _fileService.LoadBinaryFile(filePath);
					var decryptedBytes = _cryptographyService.AES256Decode(tmpBytes);
					var decryptedLog = Encoding.Default.GetString(decryptedBytes);

					var logEvents = GetDataFromLogFile(decryptedLog);

					LogEvents.AddRange(logEvents);
				}

				CanSaveToFile = false;

				UpdateFilteredCollection(-1, fromFile: true);
			}
			catch (Exception ex)
			{
				LogEvents.AddRange(tmpLogEvents);
				UpdateFilteredCollection(-1, fromFile: true);

				_logger.Info($"Error parsing element in line {indexLine}. Error: {ex}");
				await DialogAssistant.ShowInfoDialog(_navigationService, this, Resource.CanNotLoadFile, Resource.EventsHistory, false, false);
			}
		}

		/// <summary>
		/// path starts as an empty string so the catch block can still log it if the dialog call
		/// itself throws.
		/// </summary>
		public async Task SaveToFileCommand()
		{

			var path = "";

			try
			{
				path = _windowsDialogService.GetPathToFileSave(SaveFilters, "elg", DefaultSaveFileName);
				if (string.IsNullOrWhiteSpace(path))
					return;

				var fileInfo = new FileInfo(path);
				var extension = fileInfo.Extension.ToLower();
				if (extension == FileExtensions.TypeToString[FileExtension.Elg])
				{
					// ELG content comes from the base class's GetLogBytesForEncryption, not from
					// the per-event strings used by the other formats.
					var dataBytes = GetLogBytesForEncryption();
					var cryptedBytes = _cryptographyService.AES256Encode(dataBytes);
					_fileService.SaveBinaryFile(path, cryptedBytes);
				}
				else
				{
					var eventsToSave = LogEvents.ToArray();

					var sb = new StringBuilder();
					// CSV rows use ToStringCSV. Every other extension, such as the LOG filter,
					// uses ToString, with one event per line.
					var isSaveToCsv = extension == FileExtensions.TypeToString[FileExtension.Csv];
					foreach (var logEvent in eventsToSave)
					{
						sb.AppendLine(isSaveToCsv ? logEvent.ToStringCSV() : logEvent.ToString());
					}

					_fileService.SaveTextFile(path, sb.ToString());
				}
			}
			catch (Exception ex)
			{
				_logger.Info($"Error saving file {path}. Error: {ex}");
				// The template's {1} and {2} are filled with plain string Replace, not
				// string.Format.
				var message = Resource.CanNotSaveFileTemplate.Replace("{1}", path).Replace("{2}", ex.Message);
				await DialogAssistant.ShowInfoDialog(_navigationService, this, message, Resource.EventsHistory, false, false);
			}
		}

		public void ToggleChartCommand()
		{
			ChartViewModel.EventsHistoryViewModel.IsChartVisible = !ChartViewModel.EventsHistoryViewModel.IsChartVisible;
		}

		/// <summary>
		/// Unboxing null or a value that is not ChartOperations throws. The empty catch keeps the
		/// ZoomDefaultOut default in that case.
		/// </summary>
		public void ChartOperationCommand(object operation)
		{
			ChartOperations chartOperation = ChartOperations.ZoomDefaultOut;

			try
			{
				chartOperation = (ChartOperations)operation;
			}
			catch
			{
			}

			ChartViewModel.ChartOperation(chartOperation);
		}

		public void ToggleExtraButtonsCommand()
		{
			IsExtraButtonsVisible = !IsExtraButtonsVisible;
		}
	}
}
