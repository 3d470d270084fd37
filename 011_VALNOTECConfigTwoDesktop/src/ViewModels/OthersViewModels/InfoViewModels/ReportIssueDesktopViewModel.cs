/*
 * Desktop variant of the report-issue view model that lets the user pick an attachment with a
 * Windows open-file dialog and flags it when its size is over MaxAttachmentSize.
 */
using BrabeTia.Desktop.Services;
using VALNOTEC.Config.Two.Core.ViewModels;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Services.HttpService;
using MvvmCross;
using System;
using System.IO;

namespace VALNOTEC.Config.Two.Desktop.ViewModels.OthersViewModels.InfoViewModels
{
	public class ReportIssueDesktopViewModel : ReportIssueViewModel
	{
		private readonly IWindowsDialogService _windowsDialogService;

		public ReportIssueDesktopViewModel(
			IEmiService emiService,
			IFileService fileService,
			IHttpService httpService,
			ILoggerService loggerService,
			GaltaLio.DataContext.IDataContext context,
			IDeviceService deviceService,
			IWindowsDialogService windowsDialogService,
			bool isReportError = false,
			Action closeAction = null) : 
			base(emiService, fileService, httpService, loggerService, context, deviceService, isReportError, closeAction)
		{
			_windowsDialogService = windowsDialogService;
		}

		public void ChooseFileCommand()
		{
			// One empty filter and an empty default extension are passed, so the dialog is not
			// limited to a file type.
			AttachmentPath = _windowsDialogService.GetPathToFileOpen(new string[] { "" }, "");

				if (AttachmentPath != null)
				{
					FileInfo fileInfo = new FileInfo(AttachmentPath);
					// The comparison is strict, so a file exactly MaxAttachmentSize bytes long is
					// accepted.
					IsAttachmentTooBig = fileInfo.Length > MaxAttachmentSize;

					// The path is replaced with the warning text, so AttachmentPath no longer
					// holds a file path while IsAttachmentTooBig is true.
					if (IsAttachmentTooBig)
						AttachmentPath = Resource.AttachmentFileExceedesMaximumSize;
				}
				else
					IsAttachmentTooBig = false;
		}
	}
}	
