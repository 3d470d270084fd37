/*
 * Flattens a connection channel profile into bindable summary values for display. The constructor
 * reads the profile once, formats the SMS and cellular server entries as text, derives an active
 * flag per channel from that text, and sets IsDisplayed when any channel is active. Later property
 * changes raise notifications but are not written back to the profile.
 */
using MvvmCross.ViewModels;
using SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
  public class ProfileSummary : MvxNotifyPropertyChanged
  {
    private bool _isDefault;

    public bool IsDefault
    {
      get { return _isDefault; }
      set { SetProperty(ref _isDefault, value); }
    }

    private string _displayName;

    public string DisplayName
    {
      get { return _displayName; }
      set { SetProperty(ref _displayName, value); }
    }

    private bool _isDisplayed;

    public bool IsDisplayed
    {
      get { return _isDisplayed; }
      set { SetProperty(ref _isDisplayed, value); }
    }

    private bool _isOnlyDefaultProfile;

    public bool IsOnlyDefaultProfile
    {
      get { return _isOnlyDefaultProfile; }
      set { SetProperty(ref _isOnlyDefaultProfile, value); }
    }

    private string _smsPrimaryServer;

    public string SmsPrimaryServer
    {
      get { return _smsPrimaryServer; }
      set { SetProperty(ref _smsPrimaryServer, value); }
    }

    private string _smsBackupServer;
    public string SmsBackupServer
    {
      get { return _smsBackupServer; }
      set { SetProperty(ref _smsBackupServer, value); }
    }

    private bool _isSmsActive;
    public bool IsSmsActive
    {
      get { return _isSmsActive; }
      set { SetProperty(ref _isSmsActive, value); }
    }

    private string _cellularPrimaryServer;
    public string CellularPrimaryServer
    {
      get { return _cellularPrimaryServer; }
      set { SetProperty(ref _cellularPrimaryServer, value); }
    }

    private string _cellularBackupServer;
    public string CellularBackupServer
    {
      get { return _cellularBackupServer; }
      set { SetProperty(ref _cellularBackupServer, value); }
    }

    private bool _isCellularPrimaryActive;
    public bool IsCellularPrimaryActive
    {
      get { return _isCellularPrimaryActive; }
      set { SetProperty(ref _isCellularPrimaryActive, value); }
    }

    private bool _isCellularBackupActive;
    public bool IsCellularBackupActive
    {
      get { return _isCellularBackupActive; }
      set { SetProperty(ref _isCellularBackupActive, value); }
    }

    public ProfileSummary(ConnectionChannelProfileObservable profile)
    {
      IsDefault = profile.IsDefault;
      DisplayName = profile.DisplayName;
      // A missing SMS channel, server or phone number yields an empty string rather than null, so
      // the later whitespace check and any bindings never see null.
      SmsPrimaryServer = !string.IsNullOrEmpty(profile.SmsChannel?.PrimaryServer?.PhoneNumber) ? profile.SmsChannel?.PrimaryServer.PhoneNumber : string.Empty;
      // The backup SMS entry mirrors the primary number; no separate SMS backup is read from the
      // profile.
      SmsBackupServer = SmsPrimaryServer;
      IsSmsActive = !string.IsNullOrWhiteSpace(SmsPrimaryServer);
      // Needs both Address and Port; if either is null or empty the entry is blank. Otherwise it
      // reads "Address: Port" with a space after the colon, e.g. Address "host" and Port "9000"
      // give "host: 9000".
      CellularPrimaryServer  = string.IsNullOrEmpty(profile.CellularNetworkChannel?.PrimaryServer?.Address) || 
                               string.IsNullOrEmpty(profile.CellularNetworkChannel?.PrimaryServer?.Port) ? 
        string.Empty : $"{profile.CellularNetworkChannel.PrimaryServer.Address}: {profile.CellularNetworkChannel.PrimaryServer.Port}";
      CellularBackupServer = string.IsNullOrEmpty(profile.CellularNetworkChannel?.BackupServer?.Address) || 
                             string.IsNullOrEmpty(profile.CellularNetworkChannel?.BackupServer?.Port) ?
        string.Empty : $"{profile.CellularNetworkChannel.BackupServer.Address}: {profile.CellularNetworkChannel.BackupServer.Port}";
      // Active only when the server flag is true and the formatted entry is non-blank, so a
      // flagged server with no port still counts as inactive.
      IsCellularPrimaryActive = profile.CellularNetworkChannel?.PrimaryServer?.IsActive == true && !string.IsNullOrWhiteSpace(CellularPrimaryServer);
      IsCellularBackupActive = profile.CellularNetworkChannel?.BackupServer?.IsActive == true && !string.IsNullOrWhiteSpace(CellularBackupServer);
      // Profiles with no active channel stay hidden.
      IsDisplayed = IsCellularPrimaryActive || IsCellularBackupActive || IsSmsActive;
    }
  }
}
