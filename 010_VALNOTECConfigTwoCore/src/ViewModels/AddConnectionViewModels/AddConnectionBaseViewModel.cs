/*
 * Base for the add/edit connection dialog: it owns six form fields, shows only those that fit the
 * chosen connection type, and closes with a ConnectionBase built from them. Prepare tells adding
 * (given a ConnectionType) from editing (given an IConnection) and selects a type. Selecting goes
 * through the IsOsmServer or IsMiniProg setters, which clear all fields and flags before calling
 * SetupControls. Each field's state change re-raises CanAdd, which the view uses to enable adding.
 * Subclasses supply port lists through SetPortComboBoxCollection and may override how the result
 * is built.
 */
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.Domain.Connection;
using GaltaLio.Models;

namespace VALNOTEC.Config.Two.Core.ViewModels.AddConnectionViewModels
{
    public abstract class AddConnectionBaseViewModel : BaseDialogViewModel<object, ConnectionBase>, IAddConnectionViewModel
    {
        protected const string DefaultAnalyzerName = "primary";
        private IList<ListItemModel> _connectionDefinitionGroup;
        protected readonly TextListItemModel Name;
        public readonly ComboBoxListItemModel Ports;
        public readonly ComboBoxListItemModel InformationPorts;
        protected readonly TextListItemModel GprsIp;
        protected readonly TextListItemModel GprsPort;
        protected readonly TextListItemModel GprsAnalyzerName;
        private bool _isOsmServer;

        /// <summary>
        /// Connection passed to Prepare for editing; null in add mode.
        /// </summary>
        protected IConnection EditingConnection;
        private bool _isMiniProg;

        public IList<ListItemModel> ConnectionDefinitionGroup
        {
            get => _connectionDefinitionGroup;
            set => SetProperty(ref _connectionDefinitionGroup, value);
        }

        /// <summary>
        /// True when no visible field fails validation; hidden fields never block it. For example,
        /// with OSM selected an empty GPRS port makes it false, while the hidden Ports and
        /// InformationPorts are not checked.
        /// </summary>
        public bool CanAdd => !_connectionDefinitionGroup.Any(e => e.IsVisible && !e.Validates);

        public bool IsOsmServer
        {
            get => _isOsmServer;
            set
            {
                // Selecting OSM first clears every field and both flags through ResetAllButtons,
                // then sets the flag and shows the OSM fields. Setting false only clears the flag,
                // so the false assignments inside ResetAllButtons do not recurse.
                if (value)
                {
                    ResetAllButtons();
                    SetProperty(ref _isOsmServer, true);
                    OnOsmServerSelected();
                }
                else
                {
                    SetProperty(ref _isOsmServer, false);
                }
            }
        }

        public bool IsMiniProg
        {
            get => _isMiniProg;
            set
            {
                // Same pattern as IsOsmServer: a true value clears everything and then shows the
                // MiniProg layout.
                if (value)
                {
                    ResetAllButtons();
                    SetProperty(ref _isMiniProg, true);
                    OnMiniProgSelected();
                }
                else
                {
                    SetProperty(ref _isMiniProg, false);
                }
            }
        }

        protected AddConnectionBaseViewModel()
        {
            // Name and the three GPRS fields validate only when non-empty; their visibility is
            // decided later by SetupControls.
            Name = new TextListItemModel(100) {Text = GaltaLio.Resources.Resource.Name, Hint = GaltaLio.Resources.Resource.EnterName, IsVisible = true, ValueRegexAction = e => !string.IsNullOrEmpty(e)};
            Ports = new ComboBoxListItemModel {Text = GaltaLio.Resources.Resource.Port, IsVisible = true, EmptyListText = GaltaLio.Resources.Resource.NoPorts};
            InformationPorts = new ComboBoxListItemModel {Text = GaltaLio.Resources.Resource.InformationPort, Info = GaltaLio.Resources.Resource.DeviceState, EmptyListText = GaltaLio.Resources.Resource.NoPorts, IsVisible = true};
            GprsIp = new TextListItemModel(64) {Text = GaltaLio.Resources.Resource.Ip, Hint = GaltaLio.Resources.Resource.AddressIPHint, IsVisible = true, ValueRegexAction = e => !string.IsNullOrEmpty(e)};
            GprsPort = new TextListItemModel(16) {Text = GaltaLio.Resources.Resource.Port, Hint = GaltaLio.Resources.Resource.PortNumberHint, IsVisible = true, ValueRegexAction = e => !string.IsNullOrEmpty(e)};
            GprsAnalyzerName = new TextListItemModel(32) {Text = GaltaLio.Resources.Resource.AnalyzerName, Hint = GaltaLio.Resources.Resource.AnalyzerNameHint, IsVisible = true, ValueRegexAction = e => !string.IsNullOrEmpty(e)};

            // Builds the list that CanAdd reads, then subscribes each field so that its changes
            // re-raise CanAdd.
            InitializeGroups();
            AddActions();
        }

        public override void Prepare(object obj)
        {
            // A ConnectionType means a new connection: only MiniProg and OsmServer pick a layout
            // here, and other types just set the title. An object that is neither a ConnectionType
            // nor an IConnection is ignored.
            if (obj is ConnectionType type)
            {
                EditingConnection = null;
                Title = GaltaLio.Resources.Resource.AddConnection;
                switch (type)
                {
                    case ConnectionType.MiniProg:
                        IsMiniProg = true;
                        break;

                    case ConnectionType.OsmServer:
                        IsOsmServer = true;
                        break;
                }
            }
            else
            {
                if (obj is IConnection connection)
                {
                    EditingConnection = connection;

                    Title = GaltaLio.Resources.Resource.EditConnection;
                    switch (connection)
                    {
                        case OsmConnection osmConnection:
                            // The selection must come first, because setting IsOsmServer clears
                            // all fields; the stored values are copied in afterwards.
                            IsOsmServer = true;
                            GprsIp.Value = osmConnection.IP;
                            GprsAnalyzerName.Value = osmConnection.AnalyzerName;
                            GprsPort.Value = osmConnection.Port;
                            Name.Value = osmConnection.Name;
                            break;
                    }
                }
            }
        }

        public virtual async void AddConnectionCommand()
        {
            // Only an OSM selection builds a result here; any other selection closes the dialog
            // with null unless a subclass overrides this.
            ConnectionBase result = null;
            if (IsOsmServer)
            {
                result = new OsmConnection {AnalyzerName = GprsAnalyzerName.Value, IP = GprsIp.Value, Port = GprsPort.Value, Name = Name.Value};
            }
            await base.CloseCommand(result);
        }

        protected virtual void ResetAllButtons()
        {
            Name.Value = string.Empty;
            GprsIp.Value = string.Empty;
            GprsPort.Value = string.Empty;
            GprsAnalyzerName.Value = string.Empty;
            IsOsmServer = false;
            IsMiniProg = false;
        }

        protected void SetupControls(ConnectionType connectionType)
        {
            bool isOsm = connectionType == ConnectionType.OsmServer;

            // Final visibility: Ports shows for every type except OsmServer, InformationPorts only
            // for SpProg, and the GPRS fields only for OsmServer. For MiniProg this leaves one
            // combo box labeled Port.
            InformationPorts.IsVisible = !isOsm;
            Ports.IsVisible = !isOsm;
            if (Ports.IsVisible)
            {
                Ports.Text = connectionType == ConnectionType.SpProg ? GaltaLio.Resources.Resource.ConfigurationPort : GaltaLio.Resources.Resource.Port;
                SetPortComboBoxCollection(Ports);
            }

            // Replaces the assignment above, narrowing InformationPorts to SpProg alone.
            InformationPorts.IsVisible = connectionType == ConnectionType.SpProg;
            if (InformationPorts.IsVisible)
            {
                SetPortComboBoxCollection(InformationPorts);
            }

            GprsIp.IsVisible = isOsm;
            GprsPort.IsVisible = isOsm;
            GprsAnalyzerName.IsVisible = isOsm;
            // Lets the view refresh the list after the items' visibility changed; the list
            // instance itself stays the same.
            RaisePropertyChanged(() => ConnectionDefinitionGroup);
        }

        /// <summary>
        /// Does nothing here; subclasses fill the given combo box with the available ports. It is
        /// called only for combo boxes that are visible.
        /// </summary>
        protected virtual void SetPortComboBoxCollection(ComboBoxListItemModel ports)
        {
        }

        private void InitializeGroups()
        {
            ConnectionDefinitionGroup = new List<ListItemModel>
            {
                Name,
                Ports,
                InformationPorts,
                GprsIp,
                GprsPort,
                GprsAnalyzerName
            };
        }

        private void AddActions()
        {
            Name.ChangeStateAction += () => { RaisePropertyChanged(() => CanAdd); };
            Ports.ChangeStateAction += () => { RaisePropertyChanged(() => CanAdd); };
            InformationPorts.ChangeStateAction += () => { RaisePropertyChanged(() => CanAdd); };
            GprsIp.ChangeStateAction += () => { RaisePropertyChanged(() => CanAdd); };
            GprsPort.ChangeStateAction += () => { RaisePropertyChanged(() => CanAdd); };
            GprsAnalyzerName.ChangeStateAction += () => { RaisePropertyChanged(() => CanAdd); };
        }

        public void OsmServerSelectedCommand()
        {
            IsOsmServer = true;
        }

        public void MiniProgSelectedCommand()
        {
            IsMiniProg = true;
        }

        private void OnOsmServerSelected()
        {
            SetupControls(ConnectionType.OsmServer);
        }

        private void OnMiniProgSelected()
        {
            SetupControls(ConnectionType.MiniProg);
        }
    }
}
