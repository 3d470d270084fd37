using System;
using System.Threading.Tasks;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Exceptions;
using GaltaLio.Models;
using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The second half of the smart device dialog: one attempt at the change that Prepare and
    /// ControlMode chose, answering the panel's refusals as ReadConfigurationViewModel does and
    /// showing any other failure in the dialog.
    /// </summary>
    public partial class SmartDeviceChangeDialogViewModel
    {
        private async Task<bool> TryWriteCommand()
        {
            try
            {
                if (ControlMode == SnapL_ControlPanelMode.PairSmart || ControlMode == SnapL_ControlPanelMode.UnpairSmart)
                    WritePairUnpair();
                else if (_connectionMode == ConnectionTaskType.RemoveDevices)
                    WriteRemoveDevices();
                else
                    WriteRefreshDevices();
                return true;
            }
            catch (ConnectionException)
            {
                _codeError = true;
                return await TryWriteCommand();
            }
            catch (WrongCodeException ex)
            {
                _appConfigurationService.SetServiceOrInstallerCode(ex.SerialNumber, _context.CurrentContext.Type, null);
                return await TryWriteCommand();
            }
            catch (DeviceTemporarilyBlockedException ex)
            {
                _deviceTemporarilyBlocked = true;
                _appConfigurationService.SetServiceOrInstallerCode(ex.SerialNumber, _context.CurrentContext.Type, null);
                return await TryWriteCommand();
            }
            catch (OperationCanceledException)
            {
                _caughtCancellation = true;
                throw;
            }
            catch (Exception e)
            {
                _logger.Error($"Can not change smart devices: {e}");
                if (!_caughtCancellation)
                {
                    switch (e)
                    {
                        case NoOsmException _:
                            DisplayErrorInfo(Resource.OsmConnectionError);
                            break;
                        case WrongOsmCodeException _:
                        case WrongOsmSerialException _:
                            DisplayErrorInfo(Resource.WrongOsmData);
                            break;
                        case WrongOsmPaswordException _:
                            DisplayErrorInfo(Resource.WrongOsmPassword);
                            break;
                        default:
                            DisplayErrorInfo(Resource.ProblemWithWritingConfiguration);
                            break;
                    }
                }
                return false;
            }
        }
    }
}
