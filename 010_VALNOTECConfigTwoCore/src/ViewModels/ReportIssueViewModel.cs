/*
 * Collects an issue report and posts it through the HTTP service to "ReportIssue", with optional
 * attachments: the current configuration serialized as an emi file, the last 2000 lines of the log
 * file, and a file the user picked. The email field and the include-configuration checkbox are
 * list items whose change actions copy their values into view-model state. Prepare resets the send
 * flags. SendEmailsCommand builds the attachments, sends the report only if building them threw
 * nothing, and closes with whether the post succeeded. In critical-error mode the cancel button
 * reads Close, and CloseCommand runs the supplied close action instead of closing the dialog.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Emi;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Domain.WirelessDevices;
using GaltaLio.Models;
using GaltaLio.Models.Emi;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Services.HttpService;
using GaltaLio.Services.HttpService.Utils;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
  public class ReportIssueViewModel : BaseDialogViewModel<object, bool?>, IReportIssueViewModel
  {
    private string _message;
    private string _attachmentPath;
    private bool _isCriticalReportError;
    private string _acceptButtonText;
    private string _emailAddress;
    private bool _isIncludeThisConfiguration;
    private string _cancelButtonText;
    private bool _isAttachmentTooBig;
    private IList<ListItemModel> _additionalOptionsGroup;
    private readonly TextListItemModel _emailAddressListItem = new TextListItemModel(100)
    {
      Text = Resource.Email
    };
    private readonly CheckableListItemModel _isIncludeThisConfigurationListItem = new CheckableListItemModel
    {
      Text = Resource.IncludeThisConfiguration
    };
    private readonly IEmiService _emiService;
    private readonly IHttpService _httpService;
    private readonly IFileService _fileService;
    private readonly IDataContext _context;
    private readonly ILoggerService _loggerService;
    private readonly IDeviceService _deviceService;
    /// <summary>
    /// Only the tail of the log is attached; see GetAttachments.
    /// </summary>
    private readonly int _readLastLogLines = 2000;
    private Action _closeAction;
    /// <summary>
    /// Null until a send is attempted; a null value closes the dialog as false.
    /// </summary>
    private bool? _emailSent;
    private bool _attachementsAdded;
    protected readonly int MaxAttachmentSize = 1048576;

    public string Message
    {
      get => _message;
      set => SetProperty(ref _message, value, nameof(Message));
    }

    public string AttachmentPath
    {
      get => _attachmentPath;
      set => SetProperty(ref _attachmentPath, value, nameof(AttachmentPath));
    }

    public bool IsCriticalReportError
    {
      get => _isCriticalReportError;
      set => SetProperty(ref _isCriticalReportError, value, nameof(IsCriticalReportError));
    }

    public string AcceptButtonText
    {
      get => _acceptButtonText;
      set => SetProperty(ref _acceptButtonText, value, nameof(AcceptButtonText));
    }

    public string EmailAddress
    {
      get => _emailAddress;
      set => SetProperty(ref _emailAddress, value, nameof(EmailAddress));
    }

    public bool IsIncludeThisConfiguration
    {
      get => _isIncludeThisConfiguration;
      set => SetProperty(ref _isIncludeThisConfiguration, value, nameof(IsIncludeThisConfiguration));
    }

    public string CancelButtonText
    {
      get => _cancelButtonText;
      set => SetProperty(ref _cancelButtonText, value, nameof(CancelButtonText));
    }

    public bool IsAttachmentTooBig
    {
      get => _isAttachmentTooBig;
      set => SetProperty(ref _isAttachmentTooBig, value, nameof(IsAttachmentTooBig));
    }

    /// <summary>
    /// Read once in the constructor to set the checkbox's visibility, so later changes to the
    /// device or mode do not update it.
    /// </summary>
    public bool IsIncludeConfigurationVisible => _context.ObservableDevice != null && !IsCriticalReportError;

    public IList<ListItemModel> AdditionalOptionsGroup
    {
      get => _additionalOptionsGroup;
      set => SetProperty(ref _additionalOptionsGroup, value, nameof(AdditionalOptionsGroup));
    }

    public ReportIssueViewModel(IEmiService emiService, IFileService fileService, IHttpService httpService,
      ILoggerService loggerService, IDataContext context, IDeviceService deviceService, bool isReportError = false, Action closeAction = null)
    {
      Title = Resource.ReportAnIssue;
      _emiService = emiService;
      _httpService = httpService;
      _fileService = fileService;
      _loggerService = loggerService;
      _context = context;
      _deviceService = deviceService;
      _closeAction = closeAction;

      InitGroups();
      AddActions();

      IsCriticalReportError = isReportError;
      // Must come after IsCriticalReportError is set, because the visibility depends on it.
      _isIncludeThisConfigurationListItem.IsVisible = IsIncludeConfigurationVisible;
      AcceptButtonText = Resource.Send;
      CancelButtonText = IsCriticalReportError ? Resource.Close : Resource.Cancel1;
    }

    private void InitGroups()
    {
      AdditionalOptionsGroup = new List<ListItemModel>
      {
        _emailAddressListItem,
        _isIncludeThisConfigurationListItem
      };
    }

    private void AddActions()
    {
      // Writes the backing field directly, so no EmailAddress change notification is raised;
      // SendMails reads this field.
      _emailAddressListItem.ChangeStateAction += () => { _emailAddress = _emailAddressListItem.Value; };
      _isIncludeThisConfigurationListItem.ChangeStateAction += () =>
      {
        IsIncludeThisConfiguration = _isIncludeThisConfigurationListItem.Checked;
      };
    }

    public async void SendEmailsCommand()
    {
      var attachments = GetAttachments();
      // If any attachment step threw, nothing is posted and _emailSent keeps its value from
      // Prepare, null, so the dialog closes with false.
      if (_attachementsAdded)
        SendMails(attachments);

      await base.CloseCommand(_emailSent ?? false);
    }

    public override async Task CloseCommand()
    {
      if (IsCriticalReportError)
        _closeAction.Invoke();
      else await base.CloseCommand(default);
    }

    private List<Attachment> GetAttachments()
    {
      var attachments = new List<Attachment>();

      try
      {
        if (IsIncludeThisConfiguration)
        {
          // The message goes out first, then the observable device is synchronized into the
          // current context, which is the object serialized below.
          _messenger.Publish(new PrepareConfigMessage(this));
          _deviceService.Synchronize(_context.CurrentContext, _context.ObservableDevice);

          var device = _context.CurrentContext;
          var config = new EmiConfigInputModel
          {
            Firmware = string.Empty,
            SerialNumber = string.Empty,
            Type = device.Type.ToString(),
            Config = device.Config
          };

          // The wireless list merges inputs, outputs, remote controllers and smart tags into one
          // list, in that order.
          if (device is GaltaLio.Domain.Device.CpxDevice.ICpxDevice cpxDevice)
          {
            var smartDevices = cpxDevice.SmartDevices.ToList();
            var wirelessDevices = cpxDevice.WirelessInputs.Select(e => e.WirelessDevice).ToList();
            var wirelessOutputsDevices = cpxDevice.WirelessOutputs.Select(e => e.WirelessDevice).ToList();
            wirelessDevices.AddRange(wirelessOutputsDevices);
            var remoteControllers = cpxDevice.RemoteControllers.Select(e => e.WirelessDevice).ToList();
            wirelessDevices.AddRange(remoteControllers);
            var smartTags = cpxDevice.SmartTags.Select(e => e.WirelessDevice).ToList();
            wirelessDevices.AddRange(smartTags);

            config.Users = cpxDevice.Users;
            config.WirelessDevices = wirelessDevices;
            config.SmartDevices = smartDevices;
          }

          var configFile = _emiService.Serialize(config);
          attachments.Add(new Attachment
          {
            Data = configFile,
            FileName = "config.emi"
          });
        }

        if (_loggerService.IsLoggingToFile())
        {
          var loggerFilePath = _loggerService.GetLoggerFilePath();
          var logLines = File.ReadAllLines(loggerFilePath);
          IEnumerable<string> lines = logLines;

          // With 2500 log lines, 500 are skipped and the last 2000 are kept; with 2000 or fewer,
          // all are attached.
          if (logLines.Length > _readLastLogLines)
            lines = lines.Skip(logLines.Length - _readLastLogLines);

          // Each line is UTF-8 encoded with Environment.NewLine appended, so the attachment ends
          // with a newline.
          var loggerFile = lines.SelectMany(s => Encoding.UTF8.GetBytes(s + Environment.NewLine)).ToArray();
          attachments.Add(new Attachment
          {
            Data = loggerFile,
            FileName = loggerFilePath.Substring(loggerFilePath.LastIndexOf("\\", StringComparison.Ordinal) + 1)
          });
        }

        // The user's file is skipped when it is flagged too big or no path is set.
        if (!IsAttachmentTooBig && !string.IsNullOrEmpty(AttachmentPath))
        {
          var attachment = _fileService.LoadBinaryFile(AttachmentPath);
          attachments.Add(new Attachment
          {
            Data = attachment,
            FileName = AttachmentPath.Substring(AttachmentPath.LastIndexOf("\\", StringComparison.Ordinal) + 1)
          });
        }

        // Set only after every step succeeds. On an exception the partly built list is still
        // returned, but SendEmailsCommand does not post it.
        _attachementsAdded = true;
      }
      catch (Exception e)
      {
        _logger.Error($"Problem with adding attachments: {e}");
        _attachementsAdded = false;
      }

      return attachments;
    }

    private void SendMails(List<Attachment> attachments)
    {
      try
      {
        // Sender comes from the field filled by the email list item, not from the EmailAddress
        // property.
        _httpService.Post("ReportIssue", new ReportIssue
        {
          Sender = _emailAddress,
          Attachments = attachments,
          Message = Message
        }, null);

        // Reached only if Post returns without throwing.
        _emailSent = true;
      }
      catch (Exception e)
      {
        _logger.Error($"Problem with sending mails: {e}");
        _emailSent = false;
      }
    }

    public override void Prepare(object parameter)
    {
      // Cleared on each preparation so that a result from an earlier report does not carry over.
      _attachementsAdded = false;
      _emailSent = null;

      base.Prepare();
    }
  }
}
