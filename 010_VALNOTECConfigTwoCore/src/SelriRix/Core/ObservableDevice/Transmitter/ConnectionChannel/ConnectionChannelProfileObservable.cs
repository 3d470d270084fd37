/*
 * Bindable copy of a connection channel profile. The second constructor copies each field from a
 * ConnectionChannelProfile through the setters, so each assignment raises its own property change.
 * DisplayName builds the list label from IsDefault, Name and a 1-based index.
 */
namespace SelriRix.Core.ObservableDevice.Transmitter.ConnectionChannel
{
    using GaltaLio.Domain.ConnectionChannel.ConnectionChannelTypes;
    using GaltaLio.Domain.Profile;
    using GaltaLio.Resources;
    using VALNOTEC.Config.Two.Core.Models;
    using MvvmCross.ViewModels;

    public class ConnectionChannelProfileObservable : MvxNotifyPropertyChanged, IConnectionChannelProfile, IListItem
    {
        #region Core
        private int _index;
        private bool _isDefault;
        private string _name;
        private string _mcc;
        private string _mnc;
        private CellularNetworkChannel _cellularNetworkChannel;
        private SmsModeChannel _smsChannel;

        public int Index
        {
            get => _index;
            set => SetProperty(ref _index, value);
        }

        /// <summary>
        /// Index is 0-based. This adds one for display and raises no notification of its own when
        /// Index changes.
        /// </summary>
        public int DisplayIndex
        {
            get
            {
                return _index + 1;
            }
        }

        public bool IsDefault
        {
            get => _isDefault;
            set => SetProperty(ref _isDefault, value);
        }

        public string Name
        {
            get => _name;
            set
            {
                SetProperty(ref _name, value);
                // DisplayName depends on Name, so bindings to it are refreshed here too.
                RaisePropertyChanged(() => DisplayName);
            }
        }

        public string Mcc
        {
            get => _mcc;
            set => SetProperty(ref _mcc, value);
        }

        public string Mnc
        {
            get => _mnc;
            set => SetProperty(ref _mnc, value);
        }

        public CellularNetworkChannel CellularNetworkChannel
        {
            get => _cellularNetworkChannel;
            set => SetProperty(ref _cellularNetworkChannel, value);
        }

        public SmsModeChannel SmsChannel
        {
            get => _smsChannel;
            set => SetProperty(ref _smsChannel, value);
        }
        #endregion

        #region View
        public virtual string IconResourceName => "SimOutline";

        /// <summary>
        /// Names that are null, empty or only spaces count as blank. Examples: a default profile
        /// with a blank name shows Resource.DefaultProfile, and a default profile named "Home"
        /// shows "Home". A non-default profile at Index 2 named "Home" shows "3. Home". If its name
        /// is blank, it shows "3. " followed by the template filled with 3.
        /// </summary>
        public virtual string DisplayName => IsDefault ? string.IsNullOrEmpty(Name?.Trim()) ? Resource.DefaultProfile : Name : $"{DisplayIndex}. {(string.IsNullOrEmpty(Name?.Trim()) ? GetDefaultName : Name)}";

        /// <summary>
        /// Fallback name: the default-profile text, or ProfileDefaultNameTemplate formatted with
        /// the 1-based index.
        /// </summary>
        public string GetDefaultName => IsDefault ? Resource.DefaultProfile : string.Format(Resource.ProfileDefaultNameTemplate, DisplayIndex);

        #endregion

        public override string ToString()
        {
            return DisplayName;
        }

        public ConnectionChannelProfileObservable()
        {
        }

        public ConnectionChannelProfileObservable(ConnectionChannelProfile profile)
        {
            Index = profile.Index;
            IsDefault = profile.IsDefault;
            Name = profile.Name;
            Mcc = profile.Mcc;
            Mnc = profile.Mnc;
            CellularNetworkChannel = profile.CellularNetworkChannel;
            SmsChannel = profile.SmsChannel;
        }
    }
}
