namespace VALNOTEC.Config.Two.Core.Services.ConfigurationService
{
    using System.Threading.Tasks;
    using BrabeTia.MvvmApp.ViewModels;
    using GaltaLio.Domain.Device;
    using GaltaLio.Domain.Emi;
    using GaltaLio.Domain.MemoryMap;
    using GaltaLio.Models;
    using VALNOTEC.Config.Two.Core.Messages;
    using VALNOTEC.Config.Two.Core.Models;

    /// <summary>
    /// The configuration in memory as a whole: new, load, save, migrate, title and what changed.
    /// </summary>
    public interface IConfigurationService
    {
        int DoneClearances { get; set; }
        int DonePreparations { get; set; }
        bool ConfigurationReRead { get; set; }
        BaseViewModel CurrentViewModel { get; set; }

        byte[] GetFileContent(bool isEmiFile);
        void PublishNewConfiguration(ConfigurationLoadedMessage loadedMessage);
        void UpdateTitle(string configFilePath, DeviceType deviceType, bool saved = true);
        ConfigurationTitle GetConfigurationTitle();
        Task<bool> LoadConfiguration(byte[] fileContent, bool isEmiFile, string code, bool displayLoadMessage);
        Task<IDialogWindow> MigrateConfiguration(IDevice deviceToImportFrom, EmiConfig emiConfigToImport, IDevice targetDevice);
        WhatWasChangedModel GetWhatWasChanged(IDevice baseDevice, IDevice currentDevice);
        Config GetConfigClone(Config backupConfig);
        AccessToEmiFileResult AccessToEmiFromCode(string code, EmiConfig emiConfig);
    }
}
