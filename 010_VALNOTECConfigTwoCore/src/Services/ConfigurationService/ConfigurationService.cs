/*
 * Manages the lifecycle of a device configuration. It turns the file context's configuration into
 * bytes, either as an EMI package or as a raw memory map, and loads bytes back into a device that
 * becomes the data context's current and observable device. Loading EMI content first needs an
 * authorization type, which comes from a supplied code, from a default service code or from a code
 * dialog. Each load or migration ends in PublishNewConfiguration, which broadcasts clear, prepare
 * and new-configuration messages in that order and waits for the matching Done counters. The
 * comparison methods report which configuration areas differ between a base device and a current
 * device, after copying parameter groups from base to current.
 */
namespace VALNOTEC.Config.Two.Core.Services.ConfigurationService
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading;
    using System.Threading.Tasks;
    using BrabeTia.MvvmApp.Converters;
    using BrabeTia.MvvmApp.Messages;
    using BrabeTia.MvvmApp.Utils;
    using GaltaLio.Utils;
    using Constants = VALNOTEC.Config.Two.Core.Utils.Constants;
    using BrabeTia.MvvmApp.ViewModels;
    using GaltaLio.Domain.Connection;
    using GaltaLio.Domain.Device;
    using GaltaLio.Domain.Device.CpxDevice;
    using GaltaLio.Domain.Emi;
    using GaltaLio.Domain.Inputs;
    using GaltaLio.Domain.MemoryMap;
    using GaltaLio.Domain.MemoryMap.Params;
    using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
    using GaltaLio.Domain.MemoryMap.Parameters.CPX;
    using GaltaLio.Domain.MonitoringEvent;
    using GaltaLio.Domain.Outputs;
    using GaltaLio.Domain.RemoteController;
    using GaltaLio.Domain.SmartDevices;
    using GaltaLio.Domain.SmartScene;
    using GaltaLio.Domain.SmartTag;
    using GaltaLio.Domain.Users;
    using GaltaLio.Domain.WirelessDevices;
    using GaltaLio.Exceptions;
    using GaltaLio.Factories;
    using GaltaLio.Models;
    using GaltaLio.Models.Emi;
    using GaltaLio.Resources;
    using GaltaLio.Services;
    using VALNOTEC.Config.Two.Core.Messages;
    using VALNOTEC.Config.Two.Core.Models;
    using VALNOTEC.Config.Two.Core.ObservableDevice;
    using VALNOTEC.Config.Two.Core.Utils;
    using VALNOTEC.Config.Two.Core.ViewModels;
    using MvvmCross;
    using MvvmCross.Navigation;
    using MvvmCross.Plugin.Messenger;

    /// <summary>
    /// Holds only the title last built by UpdateTitle and a per-load flag. All device state lives
    /// in the injected data context.
    /// </summary>
    public class ConfigurationService : IConfigurationService
    {
        /// <summary>
        /// Set only by UpdateTitle, so GetConfigurationTitle returns null until UpdateTitle has run
        /// once.
        /// </summary>
        private ConfigurationTitle currentConfigurationTitle;

#region Fileds

        private readonly IMvxMessenger messenger;

        private readonly IMvxNavigationService navigationService;

        private readonly NLog.ILogger logger;

        private readonly IMemoryMapService memoryMapService;

        private readonly IDeviceService deviceService;

        private readonly IAssetsService assetsService;
        private readonly GaltaLio.DataContext.IDataContext context;

        private readonly IEmiService emiService;

        private readonly IEventMonitoringService eventMonitoringService;

        /// <summary>
        /// Reset at the start of LoadConfiguration and MigrateConfiguration, and set by
        /// CheckEmiAuthorizationType whenever the code prompt runs. LoadConfiguration reads it to
        /// force the success snackbar after a prompt.
        /// </summary>
        private bool askedForCode = false;
#endregion

        public ConfigurationService(
            IMvxMessenger messenger,
            IAssetsService assetsService,
            IMvxNavigationService navigationService,
            IMemoryMapService memoryMapService,
            IEmiService emiService,
            GaltaLio.DataContext.IDataContext context,
            IDeviceService deviceService,
            IEventMonitoringService eventMonitoringService)
        {
            this.messenger = messenger;
            this.navigationService = navigationService;
            this.memoryMapService = memoryMapService;
            this.emiService = emiService;
            this.assetsService = assetsService;
            this.context = context;
            this.deviceService = deviceService;
            this.eventMonitoringService = eventMonitoringService;

            this.logger = NLog.LogManager.GetCurrentClassLogger();
        }

        /// <summary>
        /// Acknowledgement counters for PublishNewConfiguration, which resets them and waits for
        /// each to reach the subscriber count of its message. Their setters are public, so code
        /// outside this class can raise them.
        /// </summary>
        public int DoneClearances { get; set; }
        public int DonePreparations { get; set; }
        public int DoneInitializations { get; set; }
        /// <summary>
        /// Starts true and is set true again after each successful LoadConfiguration. Nothing in
        /// this class sets it false.
        /// </summary>
        public bool ConfigurationReRead { get; set; } = true;

        /// <summary>
        /// Serializes the file context's configuration. When isEmiFile is true it builds an EMI
        /// package through GetEmiConfigInputModel, otherwise it uses the memory map service
        /// directly on the Config.
        /// </summary>
        public byte[] GetFileContent(bool isEmiFile)
        {
            byte[] configBytes;
            if(isEmiFile)
            {
                var emiConfigInputModel = GetEmiConfigInputModel();
                configBytes = this.emiService.Serialize(emiConfigInputModel);
            }
            else
            {
                configBytes = this.memoryMapService.Serialize(this.context.FileContext.Config, 0);
            }

            return configBytes;
        }

        /// <summary>
        /// Builds the EMI input from FileContext, not CurrentContext. Firmware and SerialNumber are
        /// left empty, and the device type is stored as its enum name.
        /// </summary>
        private EmiConfigInputModel GetEmiConfigInputModel()
        {
            var currentDevice = this.context.FileContext;
            EmiConfigInputModel emiConfigInputModel = new EmiConfigInputModel
            {
                Firmware = string.Empty,
                SerialNumber = string.Empty,
                Type = currentDevice.Type.ToString(),
                Config = currentDevice.Config,
                UseBasicUsers = currentDevice.Properties.Support.UserOldSnapCommands,
                HasJsonConfiguration = currentDevice.Properties.Support.EmiJsonConfiguration
            };

            // Only CPX devices supply wireless, smart home and user data. For other devices those
            // model members are left unset.
            if(currentDevice is ICpxDevice cpxDevice)
            {
                // Flattens every wireless entry into one list, ordered as inputs, then outputs,
                // then remote controllers, then smart tags. For example, 2 inputs, 1 output, 0
                // remotes and 3 tags give a six-item list.
                var wirelessDevices = cpxDevice.WirelessInputs.Select(e => e.WirelessDevice).ToList();
                var outputs = cpxDevice.WirelessOutputs.Select(e => e.WirelessDevice).ToList();
                wirelessDevices.AddRange(outputs);
                var remotes = cpxDevice.RemoteControllers.Select(e => e.WirelessDevice).ToList();
                wirelessDevices.AddRange(remotes);
                var smarttags = cpxDevice.SmartTags.Select(e => e.WirelessDevice).ToList();
                wirelessDevices.AddRange(smarttags);

                emiConfigInputModel.WirelessDevices = wirelessDevices;
                var smartDevices = cpxDevice.SmartDevices.ToList();
                emiConfigInputModel.SmartDevices = smartDevices;
                // Users and SmartHomeConfiguration are assigned as they are, whereas SmartDevices
                // goes through ToList into a new list.
                emiConfigInputModel.Users = cpxDevice.Users;
                emiConfigInputModel.SmartHomeConfiguration = cpxDevice.SmartHomeConfiguration;
            }

            return emiConfigInputModel;
        }

        public void PublishNewConfiguration(ConfigurationLoadedMessage loadedMessage)
        {
            // The counters are reset and the subscriber counts taken before anything is published.
            // Each wait therefore compares against the handlers registered at this moment.
            this.DonePreparations = this.DoneInitializations = this.DoneClearances = 0;

            var requiredClearances = this.messenger.CountSubscriptionsFor<ClearConfigurationMessage>();
            var requiredPreparations = this.messenger.CountSubscriptionsFor<PrepareApplicationToNewConfigurationMessage>();
            var requiredInitializations = this.messenger.CountSubscriptionsFor<NewConfigurationMessage>();

            // The phases run strictly in order: clear, then prepare, then new configuration. Each
            // of the first two waits on its counter before the next message goes out.
            this.messenger.Publish(new ClearConfigurationMessage(this));
            WindowHelper.WaitUntil(() => this.DoneClearances >= requiredClearances, 50);
            this.messenger.Publish(new PrepareApplicationToNewConfigurationMessage(this));
            WindowHelper.WaitUntil(() => this.DonePreparations >= requiredPreparations, 50);
            this.messenger.Publish(new NewConfigurationMessage(this));

            // Blocks the calling thread for about 100 ms before the caller's loaded message is
            // published.
            Task.Run(async () => await Task.Delay(100)).Wait();

            this.messenger.Publish(loadedMessage);
        }

        /// <summary>
        /// Updates title of window and viewModel
        /// </summary>
        /// <param name="configFilePath">Path to file</param>
        /// <param name="deviceType">Deviec type</param>
        /// <param name="fromFile">Informs if MemoryMap was loaded from file</param>
        public void UpdateTitle(string configFilePath, DeviceType deviceType, bool fromFile)
        {
            // A null path keeps the default Resource.New2 name.
            var shortName = Resource.New2;
            if(configFilePath != null)
            {
                shortName = System.IO.Path.GetFileNameWithoutExtension(configFilePath);

                // Files sitting directly in the temp folder lose a prefix up to and including the
                // first ".tmp.". For example, the name "a1b2.tmp.Home" gives index 4, plus 5 makes
                // 9, and Remove(0, 9) leaves "Home".
                string dirName = System.IO.Path.GetDirectoryName(configFilePath);
                // GetDirectoryName on the temp path drops its trailing separator, so the result
                // can compare equal to dirName.
                var tempDir = System.IO.Path.GetDirectoryName(System.IO.Path.GetTempPath());
                if(dirName == tempDir)
                {
                    const string emiSuffix = ".tmp.";
                    var index = shortName.IndexOf(emiSuffix);
                    if(index != -1)
                    {
                        index += emiSuffix.Length;
                    }

                    // When ".tmp." is absent, index stays -1, this check fails and the name is
                    // left unchanged.
                    if(index >= 0 && index <= shortName.Length)
                    {
                        shortName = shortName.Remove(0, index);
                    }
                }
            }

            // Titles for a connected device get an "S/N: " prefix before the short name. Titles
            // loaded from a file show the name alone.
            var label = fromFile ? "" : "S/N: ";
            // The title text is the device type's enum description in the current thread's
            // culture.
            string title = new EnumDescriptionToStringConverter().Convert(deviceType, typeof(string), null, System.Threading.Thread.CurrentThread.CurrentCulture).ToString();

            this.currentConfigurationTitle = new ConfigurationTitle()
            {
                Title = title,
                Description = label + shortName

            };

            // The short name is also stored on WindowHelper before the title message goes out.
            WindowHelper.CurrentConfigName = shortName;

            this.messenger.Publish(new UpdateTitleMessage(this, this.currentConfigurationTitle));
        }

        public ConfigurationTitle GetConfigurationTitle()
        {
            return this.currentConfigurationTitle;
        }

        public BaseViewModel CurrentViewModel { get; set; }

        /// <summary>
        /// A supplied code is tried first. If that code is null or wrong, the prompt in CheckCode
        /// runs and askedForCode is set. Returns null when the prompt yields no result or an
        /// incorrect code; otherwise it returns the result holding the authorization type.
        /// </summary>
        private async Task<AccessToEmiFileResult> CheckEmiAuthorizationType(EmiConfig emiConfig, string code)
        {
            AccessToEmiFileResult accessStatus = null;

            if(code != null)
            {
                accessStatus = this.AccessToEmiFromCode(code, emiConfig);
                if(!accessStatus.IsCorrectCode)
                {
                    code = null;
                }
            }

            if(code == null)
            {
                this.askedForCode = true;

                accessStatus = await this.CheckCode(emiConfig);

                if(accessStatus == null || !accessStatus.IsCorrectCode)
                {
                    return null;
                }
            }

            return accessStatus;
        }

        /// <summary>
        /// Returns true only when the bytes deserialize into a device that gets installed as the
        /// current configuration. It returns false for a declined code, an unsupported device or
        /// any exception. In the last two cases a failure message is also published when the start
        /// view was showing.
        /// </summary>
        public async Task<bool> LoadConfiguration(byte[] fileContent, bool isEmiFile, string code, bool displayLoadMessage)
        {
            // Captured before any await, so the failure handlers use the view state from the
            // moment loading started.
            var fromStartView = WindowHelper.InStartView;
            this.askedForCode = false;

            try
            {
                IDevice device;
                if(isEmiFile)
                {
                    // EMI content needs an authorization type before a device can be built. A null
                    // access status means no valid code was given, and the load stops without any
                    // message.
                    var emiConfig = this.emiService.Deserialize(fileContent);

                    var accessStatus = await this.CheckEmiAuthorizationType(emiConfig, code);
                    if(accessStatus == null)
                    {
                        return false;
                    }

                    device = this.deviceService.CreateNewDevice(emiConfig, accessStatus.AuthorizationType, true);

                    // Only the EMI path checks Supported. The exception is handled by the
                    // dedicated catch below, which shows a snackbar rather than a dialog.
                    if(!device.Supported)
                    {
                        throw new NotSupportedDeviceException(device.Type);
                    }
                }
                else
                {
                    var configuration = this.memoryMapService.Deserialize(fileContent, true);
                    device = this.deviceService.CreateNewDevice(configuration);
                }

                // After a code prompt the success snackbar is shown regardless of what the caller
                // asked.
                if(this.askedForCode)
                {
                    displayLoadMessage = true;
                }

                this.SetLoadedConfiguration(device, displayLoadMessage);
            }
            catch(NotSupportedDeviceException ex)
            {
                this.logger.Error($"Device is not supported {ex}");
                this.messenger.Publish(
                    new SnackBarMessage(
                        this,
                        SnackBarMessageFactory.AlertMessage(Resource.DeviceIsNotSupported)));

                if(fromStartView)
                {
                    this.messenger.Publish(new ConfigurationFailedToInitializeMessage(this));
                }

                return false;
            }
            catch(Exception ex)
            {
                // Any other failure, including a deserialization error, is logged and shown
                // through an error dialog that is awaited via navigation.
                this.logger.Error($"Cannot load configuration {ex}");
                BaseDialogViewModel dialogViewModel = this.ErrorInfoDialog(Resource.ReadingConfiguration, Resource.CanNotLoadFile);
                await this.navigationService.Navigate(dialogViewModel);

                if(fromStartView)
                {
                    this.messenger.Publish(new ConfigurationFailedToInitializeMessage(this));
                }

                return false;
            }

            // Reached only on success. It follows the same message already published inside
            // SetLoadedConfiguration.
            this.messenger.Publish(new ConfigurationFullyInitializedMessage(this));

            this.ConfigurationReRead = true;
            return true;
        }

        /// <summary>
        /// Installs the device as the data context's current device, builds its observable wrapper
        /// from the device's monitoring events, then runs the full publish sequence. A null device
        /// changes nothing and returns false; the callers in this class ignore the result.
        /// </summary>
        private bool SetLoadedConfiguration(IDevice device, bool displayLoadMessage)
        {
            var result = false;

            if(device != null)
            {
                // Both context entries are set before PublishNewConfiguration, so they already
                // hold the new device when the messages are handled.
                this.context.CurrentContext = device;
                MonitoringEventGroupsModel eventGroupData = this.eventMonitoringService.GetEvents(device);
                this.context.ObservableDevice = ObservableDeviceFactory.Create(device, eventGroupData);

                this.PublishNewConfiguration(new ConfigurationLoadedMessage(this, true, true, false));

                if(displayLoadMessage)
                {
                    this.messenger.Publish(
                        new SnackBarMessage(
                            this,
                            SnackBarMessageFactory.CorrectMessage(Resource.ConfigurationLoadedSuccefully)));
                }

                this.messenger.Publish(new ConfigurationFullyInitializedMessage(this));

                result = true;
            }

            return result;
        }

        /// <summary>
        /// Builds a device from the target type's blank configuration with the EMI data imported
        /// into it, and returns a dialog that summarizes the import. Returns null with no changes
        /// when authorization is declined or no source device is given. On an exception it returns
        /// an error dialog instead of showing it.
        /// </summary>
        public async Task<IDialogWindow> MigrateConfiguration(IDevice deviceToImportFrom, EmiConfig emiConfigToImport, IDevice targetDevice)
        {
            var startView = WindowHelper.InStartView;
            this.askedForCode = false;

            IDialogWindow dialog = null;

            try
            {
                IDevice device = null;

                if(deviceToImportFrom != null)
                {
                    // Passing a null code forces the prompt path, so the user is asked unless the
                    // stored service code equals the default.
                    var accessStatus = await this.CheckEmiAuthorizationType(emiConfigToImport, null);
                    if(accessStatus == null)
                    {
                        return dialog;
                    }

                    // The target's blank template is read from assets by file name and
                    // deserialized. The import therefore starts from a default configuration
                    // rather than from targetDevice's own Config.
                    string sourceJson = targetDevice.Properties.BlankFileName;
                    var defaultConfigText = this.assetsService.GetResourceTextAssets(sourceJson);
                    var targetDeviceToMigrate = this.deviceService.DeserializeDevice(targetDevice.Type, defaultConfigText);

                    // The out list receives the imported items. Each one appears in the dialog as
                    // its name followed by type and serial number, one per line; for example, two
                    // items give "A T1\nB T2".
                    device = this.deviceService.CreateNewDeviceWithImport(targetDeviceToMigrate.Config, emiConfigToImport, accessStatus.AuthorizationType, out var list);

                    if(device != null)
                    {
                        string display = null;
                        if(list.Count > 0)
                        {
                            List<string> deviceNames = new List<string>();
                            foreach(var item in list)
                            {
                                deviceNames.Add($"{item.Name} {item.TypeAndSerialNumber}");
                            }
                            display = string.Join("\n", deviceNames.ToArray());
                        }
                        // The second entry stays null when the list was empty.
                        string[] ss = new[] { deviceToImportFrom.Type.ToString(), display };
                        dialog = DialogAssistant.AskUser(DialogType.ImportedConfiguration, ss);
                    }
                }


                // Runs even when device is null, in which case SetLoadedConfiguration does
                // nothing.
                this.SetLoadedConfiguration(device, true);
            }
            catch(Exception ex)
            {
                this.logger.Error($"Cannot migrate configuration {ex}");
                dialog = this.ErrorInfoDialog(Resource.Migration, Resource.MigrationFailed);

                if(startView)
                {
                    this.messenger.Publish(new ConfigurationFailedToInitializeMessage(this));
                }
            }

            return dialog;
        }

        /// <summary>
        /// Builds, but does not show, an error info dialog with no connection button.
        /// LoadConfiguration navigates to it, while MigrateConfiguration hands it back to its
        /// caller.
        /// </summary>
        private BaseDialogViewModel ErrorInfoDialog(string title, string message)
        {
            InfoDialogViewModel dialogViewModel = Mvx.IoCProvider.IoCConstruct<InfoDialogViewModel>();
            dialogViewModel.Title = title;
            dialogViewModel.InfoMessage = message;
            dialogViewModel.IsError = true;
            dialogViewModel.DisplayConnectionButton = false;

            return dialogViewModel;
        }

        /// <summary>
        /// Parameter groups are synchronized first, so the group-based comparisons use the base
        /// device's groups on both sides. Detectors, users and smart devices are compared only when
        /// both devices are CPX; otherwise those flags stay false.
        /// </summary>
        public WhatWasChangedModel GetWhatWasChanged(IDevice baseDevice, IDevice currentDevice)
        {
            this.SyncParamGroups(baseDevice, currentDevice);

            bool detectorsGroupWasChanged = false, usersGroupWasChanged = false, smartDevicesChanged = false;
            if(baseDevice is ICpxDevice baseCpxDevice)
            {
                if(currentDevice is ICpxDevice currentCpxDevice)
                {
                    detectorsGroupWasChanged = currentDevice != null ? this.DetectorsGroupWasChanged(baseCpxDevice, currentCpxDevice) : false;
                    usersGroupWasChanged = currentDevice != null ? this.UsersGroupWasChanged(baseCpxDevice, currentCpxDevice) : false;
                    smartDevicesChanged = currentDevice != null ? this.SmartDevicesChanged(baseCpxDevice, currentCpxDevice) : false;
                }
            }

            bool systemConfigurationWasChanged = currentDevice != null ? this.SystemConfigurationWasChanged(baseDevice, currentDevice) : false;
            bool notSavedByWirelessConfigurationWasChanged = currentDevice != null ? this.NotSavedByWirelessConfigurationWasChanged(baseDevice, currentDevice) : false;

            return new WhatWasChangedModel
            {
                DetectorsGroup = detectorsGroupWasChanged,
                SystemConfiguration = systemConfigurationWasChanged,
                UsersGroup = usersGroupWasChanged,
                SmartDevices = smartDevicesChanged,
                SettingNotSavedByWireless = notSavedByWirelessConfigurationWasChanged
            };
        }

        /// <summary>
        /// Copies each base parameter's Group onto the current parameter with the same type and
        /// index, leaving unmatched current parameters untouched. Keys combine type and index, so
        /// one dictionary serves all parameter types without collisions.
        /// </summary>
        private void SyncParamGroups(IDevice baseDevice, IDevice currentDevice)
        {
            var paramIndexGroups = new Dictionary<string, Param>();

            foreach(ParamType paramType in Enum.GetValues(typeof(ParamType)).Cast<ParamType>())
            {
                foreach(var baseParam in baseDevice.Config.GetParams(paramType).Params)
                {
                    string key = $"{paramType}.{baseParam.Index}";
                    paramIndexGroups[key] = baseParam;
                }


                var currentParams = currentDevice.Config.GetParams(paramType);

                // Takes a snapshot of the parameters, clears the list and adds them back in their
                // original order. The same objects are re-added; only their Group may have
                // changed.
                var paramArray = currentParams.Params.ToArray();
                currentParams.Params.Clear();

                foreach(var currentParam in paramArray)
                {
                    var paramKey = $"{paramType}.{currentParam.Index}";
                    if(paramIndexGroups.ContainsKey(paramKey))
                    {
                        currentParam.Group = paramIndexGroups[paramKey].Group;
                    }


                    currentParams.Params.Add(currentParam);
                }
            }
        }

        /// <summary>
        /// Produces an independent copy by serializing the configuration to bytes and deserializing
        /// them again.
        /// </summary>
        public Config GetConfigClone(Config backupConfig)
        {
            byte[] memoryMapContent = this.memoryMapService.Serialize(backupConfig, 0);
            return this.memoryMapService.Deserialize(memoryMapContent, false);
        }

        /// <summary>
        /// The count checks run first. Equal counts also make the Zip calls below pair every rule
        /// and scene, since Zip stops at the shorter sequence.
        /// </summary>
        private bool SmartDevicesChanged(ICpxDevice firstDevice, ICpxDevice secondDevice)
        {
            if(firstDevice.SmartDevices.Count != secondDevice.SmartDevices.Count)
            {
                return true;
            }

            if(firstDevice.SmartHomeConfiguration.Rules.Count != secondDevice.SmartHomeConfiguration.Rules.Count)
            {
                return true;
            }

            if(firstDevice.SmartHomeConfiguration.Scenes.Count != secondDevice.SmartHomeConfiguration.Scenes.Count)
            {
                return true;
            }


            // Rules are compared pairwise by position, so the same rules in a different order
            // count as a change. Beyond Equals, only the action and event counts are compared.
            foreach(var tuple in firstDevice.SmartHomeConfiguration.Rules.Zip(secondDevice.SmartHomeConfiguration.Rules, Tuple.Create))
            {
                if(!tuple.Item1.Equals(tuple.Item2))
                {
                    return true;
                }

                if(tuple.Item1.Actions.Count() != tuple.Item2.Actions.Count())
                {
                    return true;
                }

                if(tuple.Item1.Events.Count() != tuple.Item2.Events.Count())
                {
                    return true;
                }
            }

            foreach(var tuple in firstDevice.SmartHomeConfiguration.Scenes.Zip(secondDevice.SmartHomeConfiguration.Scenes, Tuple.Create))
            {
                if(!tuple.Item1.Equals(tuple.Item2))
                {
                    return true;
                }

                if(tuple.Item1.Actions.Count() != tuple.Item2.Actions.Count())
                {
                    return true;
                }
            }

            // The smart device list difference is checked last, and its size is logged as a
            // warning.
            var difference = firstDevice.SmartDevices.DifferenceWith(secondDevice.SmartDevices);

            if(difference.Any())
            {
                this.logger.Warn($"Differences: {difference.Count()}");
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Checks counts first, then item differences for inputs and outputs, then the
        /// DevicesWithZone parameter group. The first mismatch returns true.
        /// </summary>
        private bool DetectorsGroupWasChanged(ICpxDevice firstDevice, ICpxDevice secondDevice)
        {
            if(firstDevice.WirelessInputs.Count != secondDevice.WirelessInputs.Count)
            {
                return true;
            }

            if(firstDevice.WirelessOutputs.Count != secondDevice.WirelessOutputs.Count)
            {
                return true;
            }

            var inputDifference = firstDevice.WirelessInputs.DifferenceWith(secondDevice.WirelessInputs);
            if(inputDifference.Any())
            {
                this.logger.Warn($"Differences: {inputDifference.Count()}");
                return true;
            }

            var outputDifference = firstDevice.WirelessOutputs.DifferenceWith(secondDevice.WirelessOutputs);
            if(outputDifference.Any())
            {
                this.logger.Warn($"Differences: {outputDifference.Count()}");
                return true;
            }

            if(!firstDevice.Config.ParamsGroupMatches(secondDevice.Config, ParamGroup.DevicesWithZone))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Follows the same pattern for users, remote controllers and smart tags, and finishes with
        /// the Users parameter group.
        /// </summary>
        private bool UsersGroupWasChanged(ICpxDevice firstDevice, ICpxDevice secondDevice)
        {
            if(firstDevice.Users.Count != secondDevice.Users.Count)
            {
                return true;
            }

            if(firstDevice.RemoteControllers.Count != secondDevice.RemoteControllers.Count)
            {
                return true;
            }

            if(firstDevice.SmartTags.Count != secondDevice.SmartTags.Count)
            {
                return true;
            }

            var remoteControllerDifference = firstDevice.RemoteControllers.DifferenceWith(secondDevice.RemoteControllers);
            if(remoteControllerDifference.Any())
            {
                this.logger.Warn($"Differences: {remoteControllerDifference.Count()}");
                return true;
            }

            var userDifference = firstDevice.Users.DifferenceWith(secondDevice.Users);
            if(userDifference.Any())
            {
                this.logger.Warn($"Differences: {userDifference.Count()}");
                return true;
            }

            var smartTagDifference = firstDevice.SmartTags.DifferenceWith(secondDevice.SmartTags);
            if(smartTagDifference.Any())
            {
                this.logger.Warn($"Differences: {smartTagDifference.Count()}");
                return true;
            }

            if(!firstDevice.Config.ParamsGroupMatches(secondDevice.Config, ParamGroup.Users))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Monitoring events are compared only when both devices are CPX. The Settings parameter
        /// group is compared for every device type.
        /// </summary>
        private bool SystemConfigurationWasChanged(IDevice firstDevice, IDevice secondDevice)
        {
            if(firstDevice is ICpxDevice firstCpxDevice)
            {
                if(secondDevice is ICpxDevice secondCpxDevice)
                {
                    var monitoringEventDifference = firstCpxDevice.MonitoringEvents.Events.DifferenceWith(secondCpxDevice.MonitoringEvents.Events);

                    if(monitoringEventDifference.Any())
                    {
                        return true;
                    }
                }
            }


            if(!firstDevice.Config.ParamsGroupMatches(secondDevice.Config, ParamGroup.Settings))
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// A null current config, or any exception while reading parameters, counts as changed.
        /// Otherwise it returns true when either primary-server-first option differs, or when the
        /// Settings difference holds a byte param at index 18, 19 or 20 or a dword param at one of
        /// the listed indices.
        /// </summary>
        private bool NotSavedByWirelessConfigurationWasChanged(IDevice firstDevice, IDevice secondDevice)
        {
            if(secondDevice.Config == null)
            {
                return true;
            }

            try
            {
                var firstParams = firstDevice.Config.GetParams(ParamGroup.Settings);
                var secondParams = secondDevice.Config.GetParams(ParamGroup.Settings);
                // Only parameters in the difference are filtered by index, so a listed index whose
                // value is equal on both sides does not trigger a change.
                var difference = firstParams.DifferenceWith(secondParams);
                var paramArray = difference.ToArray();
                var firstGlobalOptions = this.memoryMapService.GetParam<TransmitterGlobalOptions>(firstDevice.Config);
                var secondGlobalOptions = this.memoryMapService.GetParam<TransmitterGlobalOptions>(secondDevice.Config);

                if(firstGlobalOptions.IsConnectPrimaryServerFirstEth != secondGlobalOptions.IsConnectPrimaryServerFirstEth ||
                    firstGlobalOptions.IsConnectPrimaryServerFirstGprs != secondGlobalOptions.IsConnectPrimaryServerFirstGprs)
                {
                    return true;
                }

                var channelChangesIndexes = new[] { 18, 19, 20 };

                var insideChannelChangesIndexes = new[] { 22, 24, 25, 72, 73, 78, 79 };

                var channelAdditionalSettingsDifference = paramArray
                    .OfType<ByteParam>()
                    .Where(p => channelChangesIndexes.Contains(p.Index));

                var channelRegisterModeDifference = paramArray
                    .OfType<DwordParam>()
                    .Where(p => insideChannelChangesIndexes.Contains(p.Index));

                if(channelAdditionalSettingsDifference.Any() || channelRegisterModeDifference.Any())
                {
                    return true;
                }
            }
            catch
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Builds a throwaway device only to learn whether the configuration belongs to a CPX or a
        /// transmitter device. Other device families skip the default-code shortcut and go straight
        /// to the dialog, whose result may be null.
        /// </summary>
        private async Task<AccessToEmiFileResult> CheckCode(EmiConfig emiConfig)
        {
            var deviceType = this.deviceService.GetDeviceType(emiConfig.Config);
            var device = this.deviceService.CreateNewDevice(deviceType);

            // First we test if predefined device codes are in use. Next step is verification with real codes in AccessToEmiFileDialogViewModel
            if(device is ICpxDevice)
            {
                var validServiceCode = this.memoryMapService.GetParam<CpxServiceCode>(emiConfig.Config).Value == Constants.DefaultControlPanelServiceCode;

                if(validServiceCode)
                {
                    return new AccessToEmiFileResult()
                    { AuthorizationType = AuthorizationType.FirmwareUpdate, IsCorrectCode = true };
                }
            }
            else if(device is ITransmitterDevice)
            {
                var validServiceCode = this.memoryMapService.GetParam<TransmitterServiceCode>(emiConfig.Config).Value == Constants.DefaultTransmitterServiceCode;

                if(validServiceCode)
                {
                    return new AccessToEmiFileResult()
                    { AuthorizationType = AuthorizationType.FirmwareUpdate, IsCorrectCode = true };
                }
            }

            // Next attempt - asking user to enter the code
            var viewModel = Mvx.IoCProvider.IoCConstruct<AccessToEmiFileDialogViewModel>();
            viewModel.Title = Resource.AccessToFile;

            // The dialog receives the EMI config as its parameter, and its return value becomes
            // the access result.
            return await this.navigationService.Navigate<EmiConfig, AccessToEmiFileResult>(viewModel, emiConfig);
        }

        /// <summary>
        /// Matches the code against the installer code first and then the service code, giving
        /// Installer, FirmwareUpdate, or an incorrect result with None. Because the installer check
        /// comes first, a code equal to both yields Installer.
        /// </summary>
        public AccessToEmiFileResult AccessToEmiFromCode(string code, EmiConfig emiConfig)
        {
            var deviceType = this.deviceService.GetDeviceType(emiConfig.Config);
            var device = this.deviceService.CreateNewDevice(deviceType);

            string serviceCode = string.Empty;
            string installerCode = string.Empty;
            if(device is ICpxDevice)
            {
                serviceCode = this.memoryMapService.GetParam<CpxServiceCode>(emiConfig.Config).Value;
                installerCode = this.memoryMapService.GetParam<CpxInstallerCode>(emiConfig.Config).Value;
            }
            else if(device is ITransmitterDevice)
            {
                serviceCode = this.memoryMapService.GetParam<TransmitterServiceCode>(emiConfig.Config).Value;
                installerCode = this.memoryMapService.GetParam<TransmitterInstallerCode>(emiConfig.Config).Value;
            }

            AccessToEmiFileResult accessToEmiFileResult = null;

            if(code == installerCode)
            {
                accessToEmiFileResult = new AccessToEmiFileResult
                {
                    IsCorrectCode = true,
                    AuthorizationType = AuthorizationType.Installer
                };
            }
            else if(code == serviceCode)
            {
                accessToEmiFileResult = new AccessToEmiFileResult
                {
                    IsCorrectCode = true,
                    AuthorizationType = AuthorizationType.FirmwareUpdate
                };
            }
            else
            {
                accessToEmiFileResult = new AccessToEmiFileResult
                {
                    IsCorrectCode = false,
                    AuthorizationType = AuthorizationType.None
                };
            }

            return accessToEmiFileResult;
        }
    }
}
