/*
 * Runs a migration dialog: the user picks a source file, which is loaded into a source device, and
 * the dialog offers as targets every supported device whose import list contains that device's
 * type. Changing FilePath reloads the file. The FromDevice and FromEmiConfig setters each rebuild
 * the target list. Picking a target enables CanMigrate, and MigrateCommand passes the source
 * device, its emi config and the target to the configuration service. The dialog closes with true
 * when the service returns and false when it throws. The Info text listing importable source types
 * is built once, in the constructor.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Emi;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Resources;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Services.ConfigurationService;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
  public abstract class MigrationBaseViewModel : BaseDialogViewModel<int, bool>, IMigrationViewModel
  {
    private string _error;
    private string _info;
    private string _lastModifyTime;
    private string _exactModifyDate;
    private string _configurationSource;
    private string _filePath;
    private IList<IDevice> _devices;
    private IDevice _fromDevice;
    private EmiConfig _fromEmiConfig;
    protected readonly IEmiService EmiService;
    protected readonly IDeviceService DeviceService;
    protected readonly IMemoryMapService MemoryMapService;
    private IDevice _targetDevice;
    private readonly IList<IDevice> _allSupportedDevices;
    private readonly IConfigurationService _configurationService;
    private readonly IFileService _fileService;

    public string Error
    {
      get => _error;
      set => SetProperty(ref _error, value, nameof(Error));
    }

    public string Info
    {
      get => _info;
      set => SetProperty(ref _info, value, nameof(Info));
    }

    public string LastModifyTime
    {
      get => _lastModifyTime;
      set => SetProperty(ref _lastModifyTime, value, nameof(LastModifyTime));
    }

    public string ExactModifyDate
    {
      get => _exactModifyDate;
      set => SetProperty(ref _exactModifyDate, value, nameof(ExactModifyDate));
    }

    public string ConfigurationSource
    {
      get => _configurationSource;
      set => SetProperty(ref _configurationSource, value, nameof(ConfigurationSource));
    }

    public string FilePath
    {
      get => _filePath;
      set
      {
        // Compared before SetProperty, because afterwards the field already equals value.
        // Assigning the same path again does not reload the file.
        var comparison = !String.Equals(_filePath, value);
        SetProperty(ref _filePath, value, nameof(FilePath));
        if (comparison)
          RefreshAvaliableDevices();
      }
    }

    public IList<IDevice> Devices
    {
      get => _devices;
      set => SetProperty(ref _devices, value, nameof(Devices));
    }

    public IDevice FromDevice
    {
      get => _fromDevice;
      set
      {
        SetProperty(ref _fromDevice, value, nameof(FromDevice));
        SetAvailableDevices();
      }
    }

    public EmiConfig FromEmiConfig
    {
      get => _fromEmiConfig;
      set
      {
        SetProperty(ref _fromEmiConfig, value, nameof(FromEmiConfig));
        SetAvailableDevices();
      }
    }

    /// <summary>
    /// Computed from the target field, so SetTargetDeviceCommand has to raise the change
    /// notification itself.
    /// </summary>
    public bool CanMigrate => _targetDevice != null;
    public IDialogWindow MigrationResultDialog { get; private set; }
    public override string Title => Resource.Migration;
    /// <summary>
    /// Kept for derived view models.
    /// </summary>
    protected List<Step> BaseSteps { get; set; }

    protected MigrationBaseViewModel(IFileService fileService, IEmiService emiService,
      IMemoryMapService memoryMapService, IDeviceService deviceService, IConfigurationService configurationService)
    {
      _configurationService = configurationService;
      _fileService = fileService;
      EmiService = emiService;
      MemoryMapService = memoryMapService;
      DeviceService = deviceService;
      _configurationSource = Resource.Configuration;
      // Cached here for the target filter; InitInfo asks the service again on its own.
      _allSupportedDevices = deviceService.GetAllSupportedDevices();

      InitInfo();
    }

    /// <summary>
    /// Each source assignment below goes through its setter, so Devices is recomputed as a side
    /// effect. An empty path clears only the source device and leaves Error and the date texts as
    /// they were.
    /// </summary>
    protected void RefreshAvaliableDevices()
    {
      if (string.IsNullOrEmpty(FilePath))
      {
        FromDevice = null;
        return;
      }

      GaltaLio.Domain.MemoryMap.Config memoryMap = null;
      IDevice newDevice = null;
      FromEmiConfig = null;
      DateTime? lastWriteTime = null;

      // If reading or parsing throws, FromDevice becomes null. If only device creation throws,
      // memoryMap is already set, so the device-cannot-be-source error is shown instead of the
      // load error.
      try
      {
        var file = _fileService.LoadBinaryFile(FilePath);
        lastWriteTime = _fileService.GetLastWriteTime(FilePath);

        if (IsEmiFile(FilePath))
        {
          var emi = EmiService.Deserialize(file);
          memoryMap = emi.Config;
          newDevice = DeviceService.CreateNewDevice(emi, AuthorizationType.FirmwareUpdate, true);
          FromEmiConfig = emi;
        }
        else
        {
          memoryMap = MemoryMapService.Deserialize(file, true, default(DeviceType));
          newDevice = DeviceService.CreateNewDevice(memoryMap, false);
        }

        FromDevice = newDevice;
      }
      catch
      {
        FromDevice = null;
      }

      // memoryMap is null only when loading or deserializing failed before it was assigned.
      if (memoryMap == null)
      {
        Error = Resource.CanNotLoadFile;
        FromEmiConfig = null;
        ConfigurationSource = Resource.Configuration;
      }
      else
      {
        // When newDevice is null the Count check is skipped, which matters because the FromDevice
        // setter has already set Devices to null. A device with no importing targets gets the same
        // error as a failed device.
        if (newDevice == null || Devices.Count == 0)
        {
          var resource = Resource.DeviceCannotBeMigrationSourceTemplate;
          Error = resource.Replace("{1}", Functions.EnumDescriptionToString(memoryMap.DeviceType));
        }
        else Error = "";

        ConfigurationSource = Resource.ConfigurationSourceTemplate.Replace("{0}",
          Functions.EnumDescriptionToString(memoryMap.DeviceType));
      }

      // lastWriteTime stays null when LoadBinaryFile throws, so both date texts are blanked.
      LastModifyTime = lastWriteTime != null
        ? Resource.LastModifiedTemplate.Replace("{0}", Converters.ToRelativeDate(lastWriteTime.Value))
        : string.Empty;

      ExactModifyDate = lastWriteTime != null
        ? $"{lastWriteTime.Value.ToShortDateString()}, {lastWriteTime.Value.ToLongTimeString()}"
        : string.Empty;
    }

    protected bool IsEmiFile(string fileName)
    {
      // Checks only the last three characters, case-sensitively and without a dot: "a.emi" and
      // "xemi" match, "a.EMI" does not.
      return fileName.EndsWith("emi");
    }

    public override void Prepare(int parameter)
    {
    }

    public override Task CloseCommand()
    {
      return base.CloseCommand(false);
    }

    /// <summary>
    /// Bound to the target picker, which is the only place CanMigrate changes.
    /// </summary>
    public void SetTargetDeviceCommand(IDevice device)
    {
      _targetDevice = device;
      RaisePropertyChanged(() => CanMigrate);
    }

    public async void MigrateCommand()
    {
      // Cleared first so that a failed migration leaves no earlier result. The dialog closes with
      // false when migration throws.
      MigrationResultDialog = null;

      try
      {
        MigrationResultDialog = await _configurationService.MigrateConfiguration(FromDevice, FromEmiConfig, _targetDevice);
      }
      catch (Exception)
      {
        MigrationResultDialog = null;
        await base.CloseCommand(false);
        return;
      }

      await base.CloseCommand(true);
    }

    private void SetAvailableDevices()
    {
      if (_fromDevice == null)
      {
        Devices = null;
        return;
      }

      // For example, a source of type T keeps only devices whose CanImportFrom includes T; a
      // device listing nothing is never offered.
      Devices = _allSupportedDevices.Where(e => e.Properties.CanImportFrom.Contains(_fromDevice.Type)).ToList();
    }

    private void InitInfo()
    {
      var types = new HashSet<DeviceType>();

      // The HashSet makes a type listed by several devices appear only once in the Info text.
      foreach (var device in DeviceService.GetAllSupportedDevices())
      {
        foreach (var canImportFrom in device.Properties.CanImportFrom)
        {
          types.Add(canImportFrom);
        }
      }

      Info = Resource.MigrationBetweenSelectedDeviceTypes + Environment.NewLine +
             Resource.SupportedTypes + ":" + Environment.NewLine + string.Join(Environment.NewLine,
               types.Select(e => $"{Functions.EnumDescriptionToString(e)}"));
    }
  }
}
