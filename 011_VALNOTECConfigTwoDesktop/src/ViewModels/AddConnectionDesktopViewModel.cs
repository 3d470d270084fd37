/*
 * Backs the desktop dialog that creates or edits a device connection of type SpProg, GdProg or
 * MiniProg, each bound to a serial, USB or Bluetooth port chosen from combo boxes. The IsGdProg
 * and IsSpProg flags act as radio buttons: setting one clears the others through ResetAllButtons,
 * then reconfigures the controls. The constructor starts a background port scan through
 * RefreshCommand, which fills both port combo boxes via SetPortComboBoxCollection and can be
 * cancelled by a CloseApplicationMessage. Prepare either preselects a type or loads an existing
 * connection into the fields, and AddConnectionCommand turns the selection into a new connection
 * object that is handed to CloseCommand.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Models.ListModels;
using GaltaLio.Domain.Connection;
using GaltaLio.Models;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.ViewModels.AddConnectionViewModels;
using VALNOTEC.Config.Two.Desktop.Models;
using VALNOTEC.Config.Two.Desktop.Services;

namespace VALNOTEC.Config.Two.Desktop.ViewModels
{
    public class AddConnectionDesktopViewModel : AddConnectionBaseViewModel
    {
        private readonly IApplicationService _applicationService;
        private readonly ISystemPortsService _systemPortsService;

        #region Variables

        private bool _isGdProg;
        public bool IsGdProg
        {
            get => _isGdProg;
            // Setting true first clears every type flag so that only one stays set, then applies
            // the GdProg control layout. Setting false only clears this flag, because
            // ResetAllButtons itself assigns false here and must not start another reset.
            set
            {
                if (value)
                {
                    ResetAllButtons();
                    SetProperty(ref _isGdProg, true);
                    OnGdProgSelected();
                }
                else
                    SetProperty(ref _isGdProg, false);
            }
        }

        private bool _isSpProg;
        public bool IsSpProg
        {
            get => _isSpProg;
            // Same exclusive-selection pattern as IsGdProg, applying the SpProg control layout
            // when set.
            set
            {
                if (value)
                {
                    ResetAllButtons();
                    SetProperty(ref _isSpProg, true);
                    OnSpProgSelected();
                }
                else
                    SetProperty(ref _isSpProg, false);
            }
        }

        private bool _isDetectionOfSystemPorts;

        public bool IsDetectionOfSystemPorts
        {
            get => _isDetectionOfSystemPorts;
            // While a scan runs, both port combo boxes are disabled so the user can't pick from a
            // list that is about to be replaced.
            set
            {
                SetProperty(ref _isDetectionOfSystemPorts, value);
                Ports.IsEnabled = !value;
                InformationPorts.IsEnabled = !value;
            }
        }

        public override string Title { get; set; }

        private CancellationTokenSource _refreshPortsTokenSource;
        private Task _refreshPortsTask;
        #endregion Variables

        public AddConnectionDesktopViewModel(IApplicationService applicationService, ISystemPortsService systemPortsService)
        {
            _applicationService = applicationService;
            _systemPortsService = systemPortsService;

            // Starts port detection at construction time on a thread-pool thread, so the view
            // model is returned before any ports are known.
            Task.Run(() => RefreshCommand());
        }

        public override void Prepare(object obj)
        {
            // Clears any type left over from an earlier use of the same instance before
            // base.Prepare and the type selection below run.
            ResetAllButtons();
            base.Prepare(obj);

            // A ConnectionType argument means a new connection of that type. An IConnection
            // argument means an existing connection is being edited. Other ConnectionType values
            // select no desktop-specific type here.
            if (obj is ConnectionType)
            {
                var connectionType = (ConnectionType) obj;
                switch (connectionType)
                {
                    case ConnectionType.SpProg:
                        IsSpProg = true;
                        break;
                    case ConnectionType.GdProg:
                        IsGdProg = true;
                        break;
                }
            }
            else if (obj is IConnection)
            {
                var connection = (IConnection) obj;

                if (connection is MiniProgConnection miniProg)
                {
                    IsMiniProg = true;

                    Name.Value = miniProg.Name;
                    SetPort(Ports, miniProg.Port);
                }
                else if (connection is GdProgConnection gdProg)
                {
                    IsGdProg = true;
                    Name.Value = gdProg.Name;
                    SetPort(Ports, gdProg.Port);
                }
                else if (connection is SpProgConnection spProg)
                {
                    IsSpProg = true;
                    Name.Value = spProg.Name;
                    SetPort(Ports, spProg.Port);
                    // Only SpProg connections carry a second, information port, so only this
                    // branch fills InformationPorts.
                    SetPort(InformationPorts, spProg.InformationPort);
                }
            }
        }

        /// <summary>
        /// Selects the combo box entry whose Name matches the stored port. If the port isn't in the
        /// current list (for example, the device isn't detected now), the whole list is replaced by
        /// one entry built from the stored port, so the saved value still shows and stays selected.
        /// </summary>
        private void SetPort(ComboBoxListItemModel comboBox, Port port)
        {
            var systemPort =
                comboBox.ComboBoxItems.FirstOrDefault(e => e is SystemPort portS && portS.Name == port.Name);
            if (systemPort == null)
            {
                var item = new SystemPort
                {
                    Address = port.Address,
                    Name = port.Name,
                    PortType = port.Type,
                    Text = port.Text
                };
                comboBox.ComboBoxItems.Clear();
                comboBox.ComboBoxItems.Add(item);
                comboBox.SelectedItem = item;
            }
            else
            {
                comboBox.SelectedItem = systemPort;
            }
        }

        public override Task Initialize()
        {
            var task = base.Initialize();
            // Hooks application shutdown so that a running port scan is cancelled.
            _messenger.Subscribe<CloseApplicationMessage>(msg => Close(msg));
            return task;
        }

        protected override void ResetAllButtons()
        {
            base.ResetAllButtons();
            IsGdProg = false;
            IsSpProg = false;
        }

        /// <summary>
        /// DoEvents runs before the scan starts. A new token source replaces the previous one on
        /// each call. The flag is set before the task starts, so the combo boxes are disabled until
        /// the scan finishes.
        /// </summary>
        public void RefreshCommand()
        {
            _applicationService.DoEvents();

            _refreshPortsTokenSource = new CancellationTokenSource();

            IsDetectionOfSystemPorts = true;

            // The token is also passed to Task.Run, so a cancel that arrives before the task
            // starts prevents it from running at all. If cancellation is requested during
            // RefreshAvaliablePorts, the task returns without rebuilding the lists or clearing the
            // detection flag.
            _refreshPortsTask = Task.Run(() =>
            {
                _systemPortsService.RefreshAvaliablePorts(_refreshPortsTokenSource.Token);
                if (_refreshPortsTokenSource.IsCancellationRequested)
                {
                    return;
                }

                SetPortComboBoxCollection(Ports);
                SetPortComboBoxCollection(InformationPorts);

                IsDetectionOfSystemPorts = false;
            }, _refreshPortsTokenSource.Token);
        }

        public void Pair(SystemPort systemPort)
        {
            // The port lists are rescanned only when pairing reports success.
            if (_systemPortsService.PairDevice(systemPort))
                RefreshCommand();
        }

        /// <summary>
        /// Each branch copies the selected SystemPort into a new Port, mapping PortType to Type. A
        /// branch returns without closing when a required port is unselected; SpProg needs both the
        /// information port and the main port. Types not handled here go to the base
        /// implementation, which returns before CloseCommand.
        /// </summary>
        public override async void AddConnectionCommand()
        {
            ConnectionBase connection;
            if (IsGdProg)
            {
                var port = Ports.SelectedItem as SystemPort;
                if (port == null) return;
                connection = new GdProgConnection
                {
                    Port = new Port
                    { 
                        Name = port.Name,
                        Address = port.Address,
                        Text = port.Text,
                        Type = port.PortType,
                    },
                    Name = Name.Value
                };
            }
            else if (IsSpProg)
            {
                var infPort = InformationPorts.SelectedItem as SystemPort;
                if (infPort == null) return;
                var port = Ports.SelectedItem as SystemPort;
                if (port == null) return;
                connection = new SpProgConnection
                {
                    InformationPort = new Port
                    {
                        Name = infPort.Name,
                        Address = infPort.Address,
                        Text = infPort.Text,
                        Type = infPort.PortType,
                    },
                    Port = new Port
                    {
                        Name = port.Name,
                        Address = port.Address,
                        Text = port.Text,
                        Type = port.PortType,
                    },
                    Name = Name.Value
                };
            }
            else if (IsMiniProg)
            {

                var port = Ports.SelectedItem as SystemPort;
                if (port == null) return;
                connection = new MiniProgConnection
                {
                    Port = new Port
                    {
                        Name = port.Name,
                        Address = port.Address,
                        Text = port.Text,
                        Type = port.PortType,
                    },
                    Name = Name.Value
                };
            }
            else
            {
                base.AddConnectionCommand();
                return;
            }

            await CloseCommand(connection);
        }

        public void SpProgSelectedCommand()
        {
            IsSpProg = true;
        }

        public void GdProgSelectedCommand()
        {
            IsGdProg = true;
        }

        /// <summary>
        /// Rebuilds the list from scratch. USB ports always come first. Paired and then available
        /// Bluetooth devices are added only for MiniProg or SpProg, so a GdProg list holds USB
        /// ports only. The previous selection is captured before the list is replaced and restored
        /// by Equals; if several entries match, the last one wins.
        /// </summary>
        protected override void SetPortComboBoxCollection(ComboBoxListItemModel comboBox)
        {
            base.SetPortComboBoxCollection(comboBox);
            var port = comboBox.SelectedItem as SystemPort;

            var systemPorts = new List<SystemPort>(_systemPortsService.GetUsbPorts());

            if (IsMiniProg || IsSpProg)
            {
                var pairedBluetooth = _systemPortsService.GetPairedBluetoothDevices();
                foreach (var systemPort in pairedBluetooth)
                {
                    systemPorts.Add(systemPort);
                }

                var availableBluetooth = _systemPortsService.GetAvailableBluetoothDevices();
                foreach (var systemPort in availableBluetooth)
                {
                    systemPorts.Add(systemPort);
                }
            }

            comboBox.ComboBoxItems = systemPorts.Cast<Object>().ToList();
            if (port == null) return;

            foreach (SystemPort item in comboBox.ComboBoxItems)
            {
                if (item.Equals(port))
                {
                    comboBox.SelectedItem = item;
                }
            }
            
        }

        /// <summary>
        /// Cancels the scan only if one was started and its task is not already cancelled.
        /// </summary>
        private void Close(CloseApplicationMessage message)
        {
            if (_refreshPortsTask == null || _refreshPortsTask.IsCanceled)
            {
                return;
            }
            _refreshPortsTokenSource.Cancel();
        }

        private void OnSpProgSelected()
        {
            SetupControls(ConnectionType.SpProg);
        }

        private void OnGdProgSelected()
        {
            SetupControls(ConnectionType.GdProg);
        }
    }
}
