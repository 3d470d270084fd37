/*
 * Runs one session with an OSM server over a TCP connection that carries a single XML stream, and
 * drives a device through it in one of several working modes. ThreadTask opens the transport and
 * starts CommandAnalyzerThread, whose parser reports each incoming message; OnMsgReceived
 * classifies it and stores it in the communication pool under the command's sequence number. The
 * sending side adds each command to the pool before sending it. SendCommandBlocking then polls
 * until the entry is answered and runs its OnSuccess or OnError callbacks on the session thread.
 * The session fetches connectors, authorizes if asked, queries devices, reads attributes and
 * dispatches on the working mode. The shared _bTerminate flag stops every wait loop, and timeouts,
 * failed responses or Terminate can set it.
 */
using System;
using GaltaLio.Services.OsmCommandClient.RemoteCommands;
using System.Threading.Tasks;
using System.Xml;
using GaltaLio.Domain.Connection;
using GaltaLio.Domain.Device;
using GaltaLio.Exceptions;
using GaltaLio.Models;
using GaltaLio.Utils;
using GaltaLio.Domain.Device.Hardware;
using System.Security.Cryptography;
using NLog;
using GaltaLio.Core.Exceptions;
using System.Threading;
using GaltaLio.Domain.Predefined;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Domain.MemoryMap;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Enum;
using GaltaLio.Domain.MemoryMap.Params;
using GaltaLio.Resources;

namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmCommandClient : IOsmCommandClient
    {
        /// <summary>
        /// Milliseconds without an answer before a wait gives up: 50000 ms is 50 seconds.
        /// SendCommandBlocking counts this from the send. WaitForAllProcessed uses it by default
        /// and counts it from the last answer.
        /// </summary>
        public const int SERVER_ANSWER_TIMEOUT = 50000;
        // number of read memory parts in one command
        public const int ReadMultiPackets = 8;
        /// <summary>
        /// Passed to StepGetHistory as its parts-per-command count. Configuration and user reads
        /// use ReadMultiPackets (8) instead.
        /// </summary>
        public const int HistoryReadMultiPackets = 12;

        public static int WriteDataBufferSize = 64;
        #region  members

        /// <summary>
        /// Task running CommandAnalyzerThread for the lifetime of one session.
        /// </summary>
        private Task _threadAnswer;
        /// <summary>
        /// Session-wide stop flag. SetTerminate sets it and only ResetTerminate clears it. Every
        /// wait loop and response dispatch checks it, so once set, later blocking sends fail.
        /// </summary>
        private bool _bTerminate;
        /// <summary>
        /// Supplied by the caller. ThreadTaskStop cancels it both when the session ends and when it
        /// is stopped early.
        /// </summary>
        private readonly CancellationTokenSource _threadAnswerToken;
        /// <summary>
        /// Connection settings for the session: analyzer name, serial number, device type, access
        /// code, keys and OSM password.
        /// </summary>
        private readonly OsmDeviceConnection _gprs;
        private readonly IDevice _device;

        /// <summary>
        /// Null when no session is open; SendCommandBlocking then returns at once without sending
        /// anything.
        /// </summary>
        private INetConnection _transport;
        /// <summary>
        /// Set by the parser task and cleared when that task ends; ThreadTaskStop reads it from
        /// another thread.
        /// </summary>
        private OsmResponseParser _parser;

        private byte[] _bytesFirmware = null;
        /// <summary>
        /// Fixed at construction. It selects the branch taken in ThreadTask, decides whether the
        /// device support check applies, and decides whether Terminate sends the closing tag.
        /// </summary>
        private readonly OsmClientWorkingMode _threadWorkingMode;

        /// <summary>
        /// True only after ThreadTask finishes its mode work and closes the stream. From then on,
        /// parser errors are ignored and Terminate does nothing.
        /// </summary>
        private bool _bIsFinishedRequestThread;
        /// <summary>
        /// Reentrancy guard so that only one Terminate call at a time performs the shutdown steps.
        /// </summary>
        private bool _bIsTerminateFunctionRun;
        private bool _bIsTerminateFunctionMessageShown;

        // OSM device
        private DeviceAttributesSet _deviceAttributes;

        // write
        private readonly DeviceWriteParams _writeParams;
        /// <summary>
        /// Caller callbacks: progress steps, prompts for codes and passwords, result delivery, the
        /// cancel token and the Finished notice.
        /// </summary>
        private readonly OsmClientActions _actions;
        private readonly Logger _log;

        // Snap services
        private readonly ISnapService _snapService;
        /// <summary>
        /// Used in write mode to deserialize the configuration re-read from the device.
        /// </summary>
        private readonly IMemoryMapService _memoryMapService;

        /// <summary>
        /// Created anew for each session. Its DeviceSrc is filled from the query-devices answer and
        /// is required before any device command.
        /// </summary>
        private OsmRemoteCommandBuilder _remoteCommandsBuilder;


        #endregion
        /// <summary>
        /// Runs on the background task. It builds a parser over the transport, routes responses to
        /// OnResponseReceived, and blocks in Parse until the stream ends or fails. A failure during
        /// a live session calls Terminate, which closes the transport, and is rethrown so the task
        /// ends faulted. A failure after completion or termination comes from the closed connection
        /// and is dropped.
        /// </summary>
        private void CommandAnalyzerThread()
        {
            Exception parserException = null;
            try
            {
                // request response analyzer
                _parser = new OsmResponseParser(_transport);
                // attach response
                _parser.OnResponseReceivedEvent = OnResponseReceived;
                // do parsing
                _parser.Parse();
            }
            catch (XmlException excXml)
            {
                // The connection is closed on purpose when the session ends or is terminated, so
                // parser errors in that state are expected and are not reported.
                if (!_bTerminate && !_bIsFinishedRequestThread)
                {
                    excXml.Source = @"XML Parser";
                    Terminate();
                    parserException = excXml;
                }
            }
            catch (Exception exc)
            {
                if (!_bTerminate && !_bIsFinishedRequestThread)
                {
                    exc.Source = @"XML Parser";
                    Terminate();
                    parserException = exc;
                }
            }
            finally
            {
                // Clearing the reference in every case lets ThreadTaskStop skip its wait once
                // parsing has ended.
                ParserToNull();
            }

            if (parserException != null)
            {
                // Rethrown only after the finally block, so the parser reference is already
                // cleared when the task faults.
                throw parserException;
            }
        }

        /// <summary>
        /// One received packet can carry several messages; each is handled in arrival order.
        /// </summary>
        protected void OnResponseReceived(OsmPacket packet)
        {
            int packetsCount = packet.MessageList.Count;
            for (int i = 0; i < packetsCount; i++)
            {
                OnMsgReceived(packet.MessageList[i]);
            }
        }

        /// <summary>
        /// Turns a message into a command result. An error code gives CommandError plus a formatted
        /// message. A status string is parsed into the enum, with spaces removed and case ignored.
        /// No error and no status means Send, the only result that DoActionOnResponse treats as
        /// success. The result is then filed under the message's sequence number.
        /// </summary>
        protected void OnMsgReceived(OsmMessage msg)
        {
            int sq = msg.Sq;
            OsmALCommandResult commandResult = OsmALCommandResult.None;
            if (!String.IsNullOrEmpty(msg.ErrorCode))
            {
                commandResult = OsmALCommandResult.CommandError;
                OsmCommandError e = OsmCommandError.None;
                int currCode = 0;
                // A non-numeric error code leaves currCode at 0.
                Int32.TryParse(msg.ErrorCode, out currCode);
                try
                {
                    // Casting an int to an enum does not check the range. An unknown code still
                    // converts and appears as its number in the message.
                    e = (OsmCommandError)currCode;
                }
                catch { }
                try
                {
                    // The template receives the numeric code, the enum name and the server's
                    // description.
                    msg.ErrorMessage = String.Format(Resource.OsmCommandResultCommandErrorTemplate, currCode.ToString(), e.ToString(), msg.ErrorDesc);
                }
                catch
                {
                    msg.ErrorMessage = "(error creating descriptive message)";
                }
            }
            else if (!string.IsNullOrEmpty(msg.Status))
            {
                // Example: status "Queue Full" becomes "QueueFull" and parses to QueueFull. If
                // parsing fails, commandResult becomes the enum's default value. Either way, only
                // a status that parses to Send leads to OnSuccess.
                System.Enum.TryParse(msg.Status.Replace(" ", ""), true, out commandResult);
                msg.ErrorMessage = GenerateCommandResultErrorMessage(commandResult);
            }
            else
            {
                commandResult = OsmALCommandResult.Send;
            }
            CommandStatusProcessResponse(sq, commandResult, msg);
        }

        /// <summary>
        /// Maps a result to localized text. CommandError, Send and any value without a case give an
        /// empty string.
        /// </summary>
        private string GenerateCommandResultErrorMessage(OsmALCommandResult value)
        {
            var ret = "";
            switch (value)
            {
                case OsmALCommandResult.None:
                    ret = Resource.None;
                    break;
                case OsmALCommandResult.NotSend:
                    ret = Resource.OsmCommandResultNotSend;
                    break;
                case OsmALCommandResult.NotSendMsgTooLong:
                    ret = Resource.OsmCommandResultNotSendMsgTooLong;
                    break;
                case OsmALCommandResult.QueueFull:
                    ret = Resource.OsmCommandResultQueueFull;
                    break;
                case OsmALCommandResult.SendNoAck:
                    ret = Resource.OsmCommandResultSendNoAck;
                    break;
            }
            return ret;
        }

        /// <summary>
        /// Read by ThreadTask in SmartRead mode as the id of the device to read. Mode is passed
        /// along with it.
        /// </summary>
        public uint SmartDeviceSingleRead { get; set; }
        public int? Mode { get; set; }
        /// <summary>
        /// Sections written in SmartWrite mode; set before ThreadTask runs.
        /// </summary>
        public ICollection<SectionValue> SmartDeviceSingleWrite { get; set; }
        /// <summary>
        /// Passed to the query-devices command at session start.
        /// </summary>
        public bool AskForOsmData { get; set; }

        /// <summary>
        /// Only stores state. Nothing is opened until ThreadTask runs, and ThreadTask resets the
        /// per-session flags again itself.
        /// </summary>
        public OsmCommandClient(OsmClientActions actions, OsmDeviceConnection gprs, DeviceWriteParams writeParams, IDevice device, byte[] bytesFirmware, OsmClientWorkingMode threadWorkingMode, ISnapService snapService, IMemoryMapService memoryMapService, CancellationTokenSource cancellationToken)
        {
            ThreadTaskStop();
            ResetTransport();
            ResetTerminate();
            ParserToNull();

            _snapService = snapService;
            _memoryMapService = memoryMapService;

            _gprs = new OsmDeviceConnection(gprs);
            _actions = actions;
            _device = device;

            _bytesFirmware = bytesFirmware;
            _threadWorkingMode = threadWorkingMode;

            _bIsFinishedRequestThread = false;
            _bIsTerminateFunctionRun = false;
            _bIsTerminateFunctionMessageShown = false;
            _writeParams = writeParams;

            _threadAnswerToken = cancellationToken;
            _log = NLog.LogManager.GetCurrentClassLogger();
        }

        /// <summary>
        /// Only sets the flag. Closing the transport and stopping the parser are left to Terminate
        /// and to ThreadTask's cleanup.
        /// </summary>
        private void SetTerminate()
        {
            _bTerminate = true;
        }
        /// <summary>
        /// Steps reach this through the operations interface, so a cancel request from the caller
        /// stops them as well as an internal termination. With no actions object it reports only
        /// the internal flag.
        /// </summary>
        private bool IsTerminated()
        {
            if (_bTerminate)
            {
                return true;
            }

            return _actions?.CancelToken.IsCancellationRequested ?? false;
        }

        /// <summary>
        /// Also clears the message-shown flag so a new session's Terminate can set it again.
        /// </summary>
        private void ResetTerminate()
        {
            _bTerminate = false;
            _bIsTerminateFunctionMessageShown = false;
        }

        /// <summary>
        /// Closing before dropping the reference ends the connection, which also ends the parser
        /// reading from it.
        /// </summary>
        private void ResetTransport()
        {
            _transport?.Close();
            _transport = null;
        }

        private void ParserToNull()
        {
            _parser = null;
        }

        /// <summary>
        /// Cancels the token, asks the parser to stop, then polls every 10 ms until it reports
        /// idle. This loop has no time limit. The null-conditional re-check matters because the
        /// parser task clears _parser on its own thread when it exits.
        /// </summary>
        public void ThreadTaskStop()
        {
            _threadAnswerToken?.Cancel();

            if (_parser != null)
            {
                _parser.Terminate = true;

                while (_parser?.IsWorking == true)
                {
                    Thread.Sleep(10);
                }
            }
        }

        /// <summary>
        /// Filled by the connectors response, either here or after Authorize, and handed to the
        /// query-devices response parsing.
        /// </summary>
        List<OsmConnector> _connectors = new List<OsmConnector>();
        /// <summary>
        /// Password used for the last authorization attempt; emptied at the start of each session.
        /// </summary>
        private string _strLastAuthPassUsed = "";

        /// <summary>
        /// Gives step classes everything they need to send commands, wait for answers and check
        /// termination without reaching into this class. DeviceAttributes is added later, once the
        /// attributes have been read.
        /// </summary>
        private OsmCommandClientOperationInterface GetCommandsInterface(OsmRemoteCommandBuilder _remoteCommandsBuilder)
        {
            return new OsmCommandClientOperationInterface()
            {
                CommandBuilder = _remoteCommandsBuilder,
                Actions = _actions,
                Log = _log,
                ClearCommandAnswerWaitingPool = ClearCommandAnswerWaitingPool,
                WaitForAllProcessed = () => WaitForAllProcessed(),
                SendCommandAsync = SendCommandAsync,
                SendCommandBlocking = SendCommandBlocking,
                ProcessResponses = () => ProcessResponses(),
                SetTerminate = SetTerminate,
                IsTerminated = IsTerminated,
            };
        }

        /// <summary>
        /// Keyed by packet sequence number. The parser task adds responses under a lock while the
        /// session thread sends commands and runs callbacks.
        /// </summary>
        private OsmCommunicationPool _communicationPool = new OsmCommunicationPool();

        /// <summary>
        /// Session entry point. The parser starts before anything is sent so no answer is missed.
        /// The steps then run in order: open the XML root, get connectors, authorize on error
        /// "010", query devices, read attributes, run the working mode and close the root. Any
        /// exception is recorded and reported through Finished. Only lock-config and wrong-code
        /// firmware errors leave this method as exceptions.
        /// </summary>
        public void ThreadTask(object state)
        {
            Exception threadException = null;

            try
            {
                // reset terminate
                ResetTerminate();

                // reset vars
                _bIsFinishedRequestThread = false;
                _strLastAuthPassUsed = "";

                // Builds the addressing used for every command from the connection's analyzer
                // name, serial number and device type.
                _remoteCommandsBuilder = new OsmRemoteCommandBuilder(_gprs.AnalyzerName, _gprs.SerialNumber, _gprs.DeviceType, 1);
                OsmCommandClientOperationInterface OperationsInterface = GetCommandsInterface(_remoteCommandsBuilder);

                _transport = new NetConnectionTcp();
                _transport.Open(_gprs);

                // attach request responses analyzer
                _threadAnswer = new Task(CommandAnalyzerThread);
                // Started before the first Send so that responses are parsed as soon as they
                // arrive.
                _threadAnswer.Start();

                _actions.UpdateStep(ConnectionStep.Connecting);

                // Every later command is a child of this root element. The root is closed after
                // the mode work, or by Terminate.
                _transport.Send("<?xml version=\"1.0\" encoding=\"UTF-8\"?><xml_al>");

                // The OnError callback below runs on this thread inside SendCommandBlocking, so
                // the flag is already set when the call returns.
                bool passwordAuthorizationRequired = false;
                // get connectors
                var packet = _remoteCommandsBuilder.GetConnectorsState();
                var responseActions = new OsmResponseActions()
                {
                    OnSuccess = (msg, data) =>
                    {
                        _log.Debug("Got connectors");
                        _connectors = msg.Connectors;
                    },
                    OnError = (msg, data) =>
                    {
                        // Error code "010" is taken as a demand for password authorization. Other
                        // errors are only logged and the session continues without connectors.
                        if (msg.ErrorCode == "010")
                        {
                            passwordAuthorizationRequired = true;
                        }
                        else
                        {
                            _log.Debug("Error getting connectors: " + msg.ErrorMessage);
                        }
                    },

                };
                // This OnError does not set the terminate flag, so a failed connectors request
                // does not make this call throw.
                SendCommandBlocking(packet, responseActions);
                if (passwordAuthorizationRequired)
                {
                    Authorize();
                }

                // QUERY DEVICES
                {
                    string deviceSrc = "";

                    var queyDevicesPacket = _remoteCommandsBuilder.QueryDevices(AskForOsmData);
                    var queryDevicesAction = new OsmResponseActions()
                    {
                        OnSuccess = (msg, data) =>
                        {
                            try
                            {
                                // A null result leaves DeviceSrc unset, and the session then stops
                                // with "no connection" below.
                                deviceSrc = RemoteCommand_QueryDevices.GetResponse(msg, _gprs, _gprs.AccessCode, _threadWorkingMode, _connectors);
                                if (deviceSrc != null)
                                {
                                    _remoteCommandsBuilder.DeviceSrc = deviceSrc;
                                }
                            }
                            catch (OsmConnectionDataException e)
                            {
                                // The inner error goes to the caller's OSM data prompt. The
                                // rethrow travels through SendCommandBlocking to this method's
                                // catch block, which unwraps it again.
                                _actions.OnGetOsmData(e.InnerException);
                                SetTerminate();
                                throw;
                            }
                        },
                        OnError = (msg, data) =>
                        {
                            _actions.OnGetOsmData(new ConnectionException());
                            SetTerminate();
                            // Throwing from the callback aborts SendCommandBlocking before its own
                            // result check.
                            throw new OsmConnectionDataException("Device cannot connect to OSM (SERIAL)", new ConnectionException());
                        },
                    };
                    SendCommandBlocking(queyDevicesPacket, queryDevicesAction);
                }

                // check that it is possible to connect
                if (String.IsNullOrEmpty(_remoteCommandsBuilder.DeviceSrc))
                {
                    throw new OsmClientException("ERR: no connection");
                }

                IDevice device = null;
                // get device attributes
                _deviceAttributes = new StepGetAttributes().Run(OperationsInterface, _threadWorkingMode);

                if (_actions.OnDeviceAttributes != null)
                {
                    device = _actions.OnDeviceAttributes(_deviceAttributes);
                }

                // Firmware mode skips the support check, so device may be null there;
                // UpdateFirmware does not use it.
                if ((_threadWorkingMode != OsmClientWorkingMode.Firmware) &&
                    (device == null || !device.Supported))
                {
                    throw new NotSupportedDeviceException(device?.Type ?? DeviceType.None);
                }
                // Set only after the support check. Mode steps read values such as DeviceInfo.Code
                // from it.
                OperationsInterface.DeviceAttributes = _deviceAttributes;

                // Drops the handshake commands from the pool so CommandsAllProcessed only scans
                // the chosen mode's commands.
                ClearCommandAnswerWaitingPool();

                // A mode without a case does no work; the stream is then closed normally.
                switch (_threadWorkingMode)
                {
                    case OsmClientWorkingMode.Read:
                        ReadConfiguration(OperationsInterface, device);
                        break;
                    case OsmClientWorkingMode.Write:
                        WriteConfiguration(OperationsInterface, device);
                        break;
                    case OsmClientWorkingMode.Firmware:
                        UpdateFirmware(OperationsInterface);
                        break;
                    case OsmClientWorkingMode.History:
                        ReadHistory(OperationsInterface, device);
                        break;
                    case OsmClientWorkingMode.SmartRead:
                        ReadSmartDevice(OperationsInterface, SmartDeviceSingleRead, Mode);
                        break;
                    case OsmClientWorkingMode.SmartWrite:
                        WriteSmartDevice(OperationsInterface, SmartDeviceSingleWrite);
                        break;
                    case OsmClientWorkingMode.SmartRefresh:
                        ReadSmartDevices(OperationsInterface);
                        break;
                }

                // Closes the root opened at session start before the connection is closed.
                _transport.Send("</xml_al>");
                _transport.Close();

                // Marks normal completion, so parser errors caused by the close are ignored and
                // Terminate becomes a no-op.
                _bIsFinishedRequestThread = true;
            }
            catch (Exception exc)
            {
                // Only the first failure of a live session terminates it and is relabeled. The
                // exception is still passed to Finished in every case.
                if (!_bTerminate && !_bIsFinishedRequestThread)
                {
                    SetTerminate();
                    exc.Source = "TCP Server";
                }

                // A device the server does not give ends the session with the error the OSM data prompt was
                // shown for (serial number or access code), which the caller's retry handles.
                threadException = (exc as OsmConnectionDataException)?.InnerException ?? exc;
            }
            finally
            {
                // Cleanup runs on success and on failure: the transport is closed, the parser
                // stopped and the caller told through Finished. Exceptions thrown here, including
                // any from the callback, are swallowed.
                try
                {
                    ResetTransport();
                    // stop thread
                    ThreadTaskStop();
                    // memory free
                    ParserToNull();
                    if (_actions.Finished != null)
                    {
                        _actions.Finished(_bTerminate, threadException);
                    }
                }
                catch { }

                // Propagate these specific exceptions up to the view level to be handled
                if (threadException is LockConfigException || ((threadException as FirmwareUpdateException)?.IsWrongCode == true))
                {
                    // Every other exception is reported only through Finished.
                    throw threadException;
                }
            }
        }

        /// <summary>
        /// Challenge-response login. With no password it prompts the caller and throws. Otherwise
        /// InitAuth returns a hex challenge, and an MD5 hash over name, password and challenge is
        /// sent back with Auth. Anything other than "OK" prompts for the password again and throws.
        /// On success the connectors are fetched again, because the first request failed for lack
        /// of authorization.
        /// </summary>
        private void Authorize()
        {
            if (_gprs.OsmPassword == null || _gprs.OsmPassword.Length == 0)
            {
                _actions.OnGetOsmPassword();
                throw new WrongOsmPaswordException();
            }

            bool authorizationOk = false;
            string challenge = "";
            // Init de authentication
            var packet = _remoteCommandsBuilder.InitAuth();
            var responseActions = new OsmResponseActions()
            {
                OnSuccess = (msg, data) =>
                {
                    _log.Debug("Init auth OK");
                    challenge = msg.Challenge;
                },
                OnError = (msg, data) =>
                {
                    _log.Debug("Init auth Error");
                    SetTerminate();
                },

            };
            // The two authorization commands go out without type, source and serial attributes.
            packet.msg.Type = null;
            packet.msg.Src = null;
            packet.msg.Sn = null;
            packet.ToXML();
            SendCommandBlocking(packet, responseActions);

            // The first two characters of the challenge are skipped before the hex decoding.
            var challengeBytes = Converters.HexToByteArray(challenge.Substring(2), false);
            var psw = Converters.ToBytes(_gprs.OsmPassword);
            var src = Converters.ToBytes(_gprs.AnalyzerName);

            // Layout is name, ':', password, ':', challenge bytes; the +2 holds the two colons.
            // Example: name "AB", password "pw" and a 4-byte challenge give 2+1+2+1+4 = 10 bytes.
            byte[] chapPasswd = new byte[challengeBytes.Length + psw.Length + src.Length + 2];
            Array.Copy(src, 0, chapPasswd, 0, src.Length);
            chapPasswd[src.Length] = (byte)':';
            Array.Copy(psw, 0, chapPasswd, src.Length + 1, psw.Length);
            chapPasswd[src.Length + 1 + psw.Length] = (byte)':';
            Array.Copy(challengeBytes, 0, chapPasswd, src.Length + 1 + psw.Length + 1, challengeBytes.Length);
            var md5Provider = new MD5CryptoServiceProvider();
            // The 16-byte MD5 digest is what Auth sends as proof of the password.
            var hash = md5Provider.ComputeHash(chapPasswd);
            _strLastAuthPassUsed = _gprs.OsmPassword;
            // Init de authentication
            packet = _remoteCommandsBuilder.Auth(hash);
            responseActions = new OsmResponseActions()
            {
                OnSuccess = (msg, data) =>
                {
                    _log.Debug("Auth send OK");
                    var result = msg.ChallengeResult;
                    // Only the exact, case-sensitive string "OK" counts as authorized.
                    authorizationOk = result == "OK";
                },
                OnError = (msg, data) =>
                {
                    _log.Debug("Auth send error");
                },

            };
            packet.msg.Type = null;
            packet.msg.Src = null;
            packet.msg.Sn = null;
            packet.ToXML();
            SendCommandBlocking(packet, responseActions);

            if (!authorizationOk)
            {
                _log.Debug("Auth OSM:not authorized!");
                _actions.OnGetOsmPassword();
                throw new WrongOsmPaswordException();
            }
            else
            {
                _log.Debug("Auth OSM:authorized ok");
                // get connectors
                packet = _remoteCommandsBuilder.GetConnectorsState();
                // Unlike the first connectors request, an error here terminates the session and
                // makes the blocking send throw.
                responseActions = new OsmResponseActions()
                {
                    OnSuccess = (msg, data) =>
                    {
                        _log.Debug("Got connectors");
                        _connectors = msg.Connectors;
                    },
                    OnError = (msg, data) =>
                    {
                        _log.Debug("Error getting connectors: " + msg.ErrorMessage);
                        SetTerminate();
                    },

                };
                SendCommandBlocking(packet, responseActions);
            }
        }

        /// <summary>
        /// Reads one smart device by id and mode and hands the result to the caller.
        /// </summary>
        private void ReadSmartDevice(OsmCommandClientOperationInterface _operationsInterface, uint id, int? mode)
        {
            // do not read full configuration
            _actions.UpdateStep(ConnectionStep.ReadingSmartDevice);
            var step = new StepGetSmartDevice(_snapService, _operationsInterface);
            var resultData = step.Run(id, mode);

            // Skipping the callback after termination keeps partial results from reaching the
            // caller.
            if (!_bTerminate)
            {
                _actions.OnGetSmartDevice?.Invoke(resultData);
            }
        }

        /// <summary>
        /// Used by SmartRefresh mode to read only the device list, without the configuration.
        /// </summary>
        private void ReadSmartDevices(OsmCommandClientOperationInterface _operationsInterface)
        {
            // do not read full configuration
            _actions.UpdateStep(ConnectionStep.ReadingDevices);

            var step = new StepGetDevices(_snapService, _operationsInterface);
            var resultData = step.Run(true, null);

            if (!_bTerminate)
            {
                _actions.OnGetDevices?.Invoke(resultData);
            }
        }

        /// <summary>
        /// Sends the given sections to one smart device; the step returns no result.
        /// </summary>
        private void WriteSmartDevice(OsmCommandClientOperationInterface _operationsInterface, ICollection<SectionValue> deviceSections)
        {
            _actions.UpdateStep(ConnectionStep.WritingSmartDevice);

            var step = new StepSendSmartDevice(_snapService, _operationsInterface);
            step.Run(deviceSections);
        }

        /// <summary>
        /// Order: unlock with the service code, announce the device's steps, read extension modules
        /// if supported, read the configuration, read wireless devices (SNAP or classic form), then
        /// users. Each result is delivered unless the session has been terminated.
        /// </summary>
        private void ReadConfiguration(OsmCommandClientOperationInterface _operationsInterface, IDevice device)
        {
            // get parse and set parameters
            DeviceSupportedProperties support = device.Properties.Support;

            // The device access code from the attributes, needed later by the users step.
            uint accesCode = _operationsInterface.DeviceAttributes.Value(DeviceInfo.Code);

            // UNLOCK ACCESS TO READ CONFIG
            var serviceCode = _actions.OnGetServiceCode();
            // An empty service code skips the unlock command entirely.
            if (!string.IsNullOrEmpty(serviceCode))
            {
                var unlockConfigPacket = _remoteCommandsBuilder.UnlockConfig(serviceCode);
                SendCommandBlocking(unlockConfigPacket, new OsmResponseActions()
                {
                    OnSuccess = (msg, data) =>
                    {
                        // A permission error comes back as a successful reply with this result
                        // text. The LockConfigException passes through SendCommandBlocking and
                        // ThreadTask, and ThreadTask's finally block rethrows it to the caller.
                        if (msg.SendAnyCommandResult == "TMPUNLOCKCFG:EPERMISIONS")
                        {
                            SetTerminate();
                            throw new LockConfigException();
                        }
                    },
                    OnError = (msg, data) =>
                    {
                        SetTerminate();
                        throw new LockConfigException();
                    }
                });
            }

            _actions.UpdateDeviceSteps(device);

            DeviceModules modules = null;
            // modules stays null when unsupported, and StepGetDevices receives null in that case.
            if (support.ExtensionModules)
            {
                modules = new StepGetHWModules().Run(_operationsInterface);
                _actions.OnGetHWModules?.Invoke(modules);
            }

            _actions.UpdateStep(ConnectionStep.ReadingConfiguration);
            var configStep = new StepGetConfiguration(_operationsInterface);
            // Reads use the device's receive buffer size and 8 parts per command.
            var resultData = configStep.Run(device.Properties.Hardware.RecvBufferSize, ReadMultiPackets);

            if (!_bTerminate)
            {
                _actions.OnConfigRead?.Invoke(resultData, false);
            }

            if (support.AnyWirelessDevices)
            {
                if (support.SnapL) // wireless devices in config or SNAP (FOXL, FOXLG...)
                {
                    _actions.UpdateStep(ConnectionStep.ReadingDevices);

                    var step = new StepGetDevices(_snapService, _operationsInterface);
                    var devicesResult = step.Run(false, modules);

                    if (!_bTerminate)
                    {
                        _actions.OnGetDevices?.Invoke(devicesResult);
                    }
                }
                else // classic OSM unit - read devices from service
                {
                    // DEVICES
                    StepGetDevicesClassic devicesClassicStep = new StepGetDevicesClassic();
                    string resultDataDevices = devicesClassicStep.Run(_operationsInterface);
                    if (!_bTerminate)
                    {
                        _actions.OnGetWirelessDevices?.Invoke(resultDataDevices);
                    }
                    // 2nd part
                    if (resultDataDevices.EndsWith(";"))
                    {
                        string resultDataDevices2nd = new StepGetDevicesClassic() { IsSecondPart = true }.Run(_operationsInterface);
                        if (!_bTerminate)
                        {
                            _actions.OnGetWirelessDevices?.Invoke(resultDataDevices2nd);
                        }
                    }

                    StepGetKeyfobs keyfobs = new StepGetKeyfobs();
                    var resultDataKeyfobs = keyfobs.Run(_operationsInterface);
                    if (!_bTerminate)
                    {
                        _actions.OnGetKeyfobs?.Invoke(resultDataKeyfobs);
                    }
                }
            }

            if (support.Users)
            {
                _actions.UpdateStep(ConnectionStep.ReadingUsers);
                var usersStep = new StepGetUsers();
                // Users are read with the access code taken from the attributes.
                var resultDataUsers = usersStep.Run(_operationsInterface, accesCode, device.Properties.Hardware.RecvBufferSize, ReadMultiPackets);

                if (!_bTerminate)
                {
                    _actions.OnGetUsers?.Invoke(resultDataUsers);
                }
            }

            return;
        }

        /// <summary>
        /// The configuration written is based on the device given to the constructor, not on the
        /// device argument; the argument is only checked for extension module support. Order:
        /// unlock, modules, an optional re-read and merge, wireless devices, configuration, an
        /// edit-device command and a final reset.
        /// </summary>
        private void WriteConfiguration(OsmCommandClientOperationInterface _operationsInterface, IDevice device)
        {
            // UNLOCK ACCESS TO WRITE CONFIG
            var serviceCode = _actions.OnGetServiceCode();
            if (!string.IsNullOrEmpty(serviceCode))
            {
                var unlockConfigPacket = _remoteCommandsBuilder.UnlockConfig(serviceCode);
                SendCommandBlocking(unlockConfigPacket, new OsmResponseActions()
                {
                    OnSuccess = (msg, data) =>
                    {
                        if (msg.SendAnyCommandResult == "TMPUNLOCKCFG:EPERMISIONS")
                        {
                            SetTerminate();
                            throw new LockConfigException();
                        }
                    },
                    OnError = (msg, data) =>
                    {
                        SetTerminate();
                        throw new LockConfigException();
                    }
                });
            }

            if (device.Properties.Support.ExtensionModules)
            {
                DeviceModules modules = new StepGetHWModules().Run(_operationsInterface);
                _actions.OnGetHWModules?.Invoke(modules);
            }

            Config mmConfig = _device.Config;
            // Puede ser que se haya designado no reeleer o reeleido de forma conjunta leer y (write/wirelessD)
            if (!_writeParams.configurationReReadSkip)
            {
                // Re-reads only when some part is not being written. Example: writing settings but
                // not wireless devices re-reads the device config, so devices already on the
                // device are written back unchanged. Writing both parts uses the local config as
                // is.
                if (!_writeParams.writeConfiguration || !_writeParams.writeWirelessDevices)
                {
                    // get and parse device config
                    _actions.UpdateStep(ConnectionStep.ReadingConfiguration);
                    var stepGetConfiguration = new StepGetConfiguration(_operationsInterface);
                    var configData = stepGetConfiguration.Run(_device.Properties.Hardware.RecvBufferSize, ReadMultiPackets);
                    mmConfig = _memoryMapService.Deserialize(configData, false, DeviceType.None);
                }
            }

            if (_writeParams.writeConfiguration)
            {
                // UpdateConfigPart is applied to mmConfig for the Settings group, using the local
                // configuration.
                _snapService.UpdateConfigPart(mmConfig, ParamGroup.Settings, _device.Config);
            }

            _actions.IsWritingConfiguration(true);

            if (_device.Properties.Support.SnapL)
            {
                if (_writeParams.writeWirelessDevices)
                {
                    _actions.UpdateStep(ConnectionStep.WritingDevices);

                    var stepGetDevices = new StepSendDevices(_snapService, _operationsInterface, _device);
                    // Devices of this type are removed before the local list is sent.
                    stepGetDevices.RunRemove(SnapL_DeviceType.DEVICE_U);
                    stepGetDevices.RunSend(SnapL_DeviceType.DEVICE_U);

                    // The devices-with-zone part is applied to mmConfig only after the devices
                    // themselves have been sent.
                    _snapService.UpdateConfigPart(mmConfig, ParamGroup.DevicesWithZone, _device.Config);
                }
            }
            else
            {
                if (_writeParams.writeWirelessDevices)
                {
                    _actions.UpdateStep(ConnectionStep.WritingDevices);
                    // Units without SNAP get detectors and sirens through separate steps.
                    var stepSendWirelessDetectors = new StepSendWirelessDetectors();
                    stepSendWirelessDetectors.Run(_operationsInterface, _device);

                    var stepSendSirens = new StepSendSirens();
                    stepSendSirens.Run(_operationsInterface, _device);
                }
            }

            _actions.UpdateStep(ConnectionStep.WritingConfiguration);
            // write configuration
            var stepSend = new StepSendConfiguration(_operationsInterface, _gprs, mmConfig);
            // Sends mmConfig, which is either the local config or the re-read config with local
            // parts applied.
            stepSend.Run();

            // reset device
            var editDevicePacket = _remoteCommandsBuilder.EditDevice(_gprs.AccessCode, _gprs.KeyGPRS, _gprs.KeySMS);
            // Sent with empty actions, so no callback runs; the call still waits for the answer
            // and throws if the session terminates.
            SendCommandBlocking(editDevicePacket, new OsmResponseActions());

            // reset packet
            var resetDevicePacket = _remoteCommandsBuilder.ResetDevice();
            // Sent without waiting, because the device restarts on this command.
            SendCommandAsync(resetDevicePacket, new OsmResponseActions());

            _actions.IsWritingConfiguration(false);
        }

        /// <summary>
        /// Unlocks with the firmware code if one is given, requests the image from the caller,
        /// sends it and resets the device. A failed transfer throws FirmwareUpdateException.
        /// </summary>
        private void UpdateFirmware(OsmCommandClientOperationInterface _operationsInterface)
        {
            // UNLOCK ACCESS TO WRITE CONFIG
            var firmwareCode = _actions.OnGetFirmwareUpdateCode();
            if (!string.IsNullOrEmpty(firmwareCode))
            {
                var unlockConfigPacket = _remoteCommandsBuilder.UnlockFirmwareUpdate(firmwareCode);
                SendCommandBlocking(unlockConfigPacket, new OsmResponseActions()
                {
                    OnSuccess = (msg, data) =>
                    {
                        if (msg.SendAnyCommandResult == "TMPUNLOCKFRMW:EPERMISIONS")
                        {
                            SetTerminate();
                            throw new FirmwareUpdateException(true, false);
                        }
                    },
                    OnError = (msg, data) =>
                    {
                        SetTerminate();
                        throw new FirmwareUpdateException(true, false);
                    }
                });
            }

            // The image is requested from the caller at this point and replaces any bytes given to
            // the constructor.
            _bytesFirmware = _actions.OnGetFirmwareUpdateData();

            _actions.UpdateStep(ConnectionStep.SendingFirmware);
            StepSendFirmware stepSend = new StepSendFirmware();
            var success = stepSend.Run(_operationsInterface, _bytesFirmware);
            if (!success)
            {
                throw new FirmwareUpdateException();
            }

            // reset packet
            var resetDevicePacket = _remoteCommandsBuilder.ResetDevice();
            SendCommandAsync(resetDevicePacket, new OsmResponseActions());

            // ThreadTask's finally block calls Finished again after this method returns.
            _actions.Finished(false, null);
        }

        /// <summary>
        /// On failure it first waits for outstanding responses, then signals Alive and terminates
        /// before rethrowing. The wait must come before SetTerminate, because WaitForAllProcessed
        /// stops looping once the flag is set.
        /// </summary>
        private void ReadHistory(OsmCommandClientOperationInterface _operationsInterface, IDevice device)
        {
            _actions.UpdateStep(ConnectionStep.ReadingEventHistory);
            StepGetHistory stepGet = new StepGetHistory();
            try
            {
                stepGet.Run(_operationsInterface, device, HistoryReadMultiPackets);
            }
            catch (Exception)
            {
                _operationsInterface.WaitForAllProcessed();
                _operationsInterface.Actions.Alive();
                _operationsInterface.SetTerminate();
                throw;
            }
        }

        private void SendCommandXml(OsmPacket packet)
        {
            string xmlRequest = packet.ToXML();
            _transport.Send(xmlRequest);
        }

        /// <summary>
        /// Throws OperationCanceledException if the caller cancelled. The command enters the pool
        /// before it is sent, because a fast reply for an unknown sequence number would be dropped.
        /// When the transport cannot send, nothing is queued, and a blocking caller waits until its
        /// timeout.
        /// </summary>
        private void SendCommandAsync(OsmPacket command, OsmResponseActions actions)
        {
            _actions.CancelToken.ThrowIfCancellationRequested();

            if (_transport.CanSend)
            {
                AddCommandToPool(command, actions);
                SendCommandXml(command);
            }
        }
        /// <summary>
        /// Sends a command and waits for its answer, then runs that command's callbacks on this
        /// thread. Returns false, or throws when throwException is true, if the session was
        /// terminated during the wait or by a callback. A timeout always throws.
        /// </summary>
        private bool SendCommandBlocking(OsmPacket packet, OsmResponseActions onResponse, bool throwException = true)
        {
            // session terminated
            if (_transport == null)
            {
                // Without a transport nothing is sent; the result reflects only the terminate
                // flag.
                return !_bTerminate;
            }

            int terminateAfterNoAnswerForMiliSeconds = SERVER_ANSWER_TIMEOUT; //wait timeout

            // send and wait for answer
            SendCommandAsync(packet, onResponse); // wait for response

            bool waitTimeout = false;
            // Milliseconds since the epoch of DateTime, taken from ticks.
            long lastSend = DateTime.UtcNow.Ticks / TimeSpan.TicksPerMillisecond;
            // answer wait
            while (!onResponse.Answered && !_bTerminate && !waitTimeout)
            {
                long now = DateTime.UtcNow.Ticks / TimeSpan.TicksPerMillisecond;

                // time out occured
                if (now - lastSend > terminateAfterNoAnswerForMiliSeconds)
                {
                    SetTerminate();
                    waitTimeout = true;
                    break;
                }

                Thread.Sleep(20); // wait shortly
            }

            if (waitTimeout)
            {
                throw new OsmClientException("Timeout waiting for response");
            }

            // manage every response from server in its turn
            DoActionOnResponse(packet.sq);

            // A callback may have set the terminate flag, which turns a received answer into a
            // failure here.
            bool isOk = !_bTerminate;
            if (!isOk && throwException)
            {
                throw new OsmClientException("Error in: " + packet.msg.Command);
            }
            return isOk;
        }

        /// <summary>
        /// Locking on the pool keeps the parser task from adding a response while the entries are
        /// cleared.
        /// </summary>
        private void ClearCommandAnswerWaitingPool()
        {
            lock (_communicationPool)
            {
                if (_communicationPool != null)
                {
                    _communicationPool.Clear();
                }
                else
                {
                    _communicationPool = new OsmCommunicationPool();
                }
            }
        }

        private void AddCommandToPool(OsmPacket packet, OsmResponseActions actions)
        {
            _communicationPool.Add(packet.sq, packet, actions);
        }

        /// <summary>
        /// Runs on the parser task. A response whose sequence number is not in the pool, for
        /// example one cleared by ClearCommandAnswerWaitingPool, is dropped.
        /// </summary>
        private void CommandStatusProcessResponse(int sq, OsmALCommandResult commandResult, OsmMessage msg)
        {
            if (_communicationPool != null)
            {
                lock (_communicationPool)
                {
                    if (_communicationPool.ContainsKey(sq))
                    {
                        _communicationPool[sq].Actions.Responses.Add(new OsmResponseStatus()
                        {
                            msg = msg,
                            result = commandResult
                        });
                    }
                }
            }
        }

        /// <summary>
        /// Result of one pass over the pool: whether every entry is done, and whether this pass ran
        /// any callback.
        /// </summary>
        struct QueueStatus
        {
            public bool allProcessed;
            public bool newAnswer;
        }

        /// <summary>
        /// Runs callbacks for entries not yet done. An empty pool reports allProcessed as true.
        /// newAnswer is true when any callback ran, which WaitForAllProcessed uses to restart its
        /// timer.
        /// </summary>
        private QueueStatus CommandsAllProcessed()
        {
            QueueStatus result = new QueueStatus
            {
                allProcessed = true,
                newAnswer = false
            };
            if (_communicationPool != null)
            {
                foreach (KeyValuePair<int, OsmCommunicationItem> item in _communicationPool)
                {
                    int sq = item.Key;
                    if (!item.Value.Actions.AllActionsDone)
                    {
                        result.allProcessed = false;
                        result.newAnswer |= DoActionOnResponse(sq);
                    }
                }
            }

            return result;
        }

        // returns true if any answer was processed, otherwise false
        private bool DoActionOnResponse(int sq)
        {
            // A caller cancel aborts processing with OperationCanceledException before any
            // callback runs.
            _actions.CancelToken.ThrowIfCancellationRequested();
            bool answerProcessed = false;
            OsmResponseActions responses;
            List<int> toActions = new List<int>();
            // Works in two phases. Under the lock, the pending responses are collected and marked
            // done, so each runs only once even when both SendCommandBlocking and
            // CommandsAllProcessed reach it. The callbacks then run outside the lock, leaving the
            // parser free to add responses.
            if (!_bTerminate)
            {
                lock (_communicationPool)
                {
                    responses = _communicationPool[sq].Actions;
                    int countRests = responses.Responses.Count;
                    for (int i = 0; i < countRests; i++)
                    {
                        if (!responses.Responses[i].actionDone)
                        {
                            if (!_bTerminate)
                            {
                                // A response reached after termination is marked done without
                                // running its callback.
                                toActions.Add(i);
                            }

                            _communicationPool[sq].Actions.Responses[i].actionDone = true; // correct. for loop above
                        }
                    }
                }
            }

            // manage answers and errors
            if (toActions.Count > 0)
            {
                responses = _communicationPool[sq].Actions;
                for (int i = 0; i < toActions.Count; i++)
                {
                    int n = toActions[i];
                    // Any result other than Send, such as QueueFull or CommandError, goes to
                    // OnError.
                    if (responses.Responses[n].result == OsmALCommandResult.Send)
                    {
                        responses.OnSuccess?.Invoke(responses.Responses[n].msg, responses.Data);
                    }
                    else
                    {
                        responses.OnError?.Invoke(responses.Responses[n].msg, responses.Data);
                    }
                    answerProcessed = true;
                }
            }

            return answerProcessed;
        }

        /// <summary>
        /// A single pass that does not wait; returns whether every pooled command is done.
        /// </summary>
        private bool ProcessResponses(int timeout = -1)
        {
            var status = CommandsAllProcessed();
            return status.allProcessed;
        }

        /// <summary>
        /// Waits until every pooled command is done. The timeout counts from the last answer, not
        /// from the start. Example: with 50000 ms, answers arriving every 10 s never time out,
        /// while 50 s of silence sets terminate and returns false.
        /// </summary>
        private bool WaitForAllProcessed(int timeout = -1)
        {
            if (timeout == -1)
            {
                timeout = SERVER_ANSWER_TIMEOUT;
            }

            bool result = true;
            bool waitTimeout = false;
            long lastAnswerReceivedTime = DateTime.UtcNow.Ticks / TimeSpan.TicksPerMillisecond;
            while (result && !_bTerminate && !waitTimeout)
            {
                var status = CommandsAllProcessed();
                if (status.allProcessed)
                {
                    // Used as the loop exit once everything is processed; the result stays true.
                    waitTimeout = true;
                }
                else
                {
                    // test if time is lag from last answer
                    long now = DateTime.UtcNow.Ticks / TimeSpan.TicksPerMillisecond;

                    // reset last time of answer
                    if (status.newAnswer)
                    {
                        lastAnswerReceivedTime = now;
                    }

                    // check time, if time is up, terminate
                    if (now - lastAnswerReceivedTime > timeout)
                    {
                        SetTerminate();
                        result = false;
                    }
                    else
                    {
                        // TIMEOUT WAIT
                        Thread.Sleep(20); // wait shortly
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Stops a live session from any thread; the parser task calls it on errors. It sets the
        /// terminate flag, closes the XML root except in firmware mode, closes the transport and
        /// stops the parser. After normal completion, or while another call is running, it only
        /// logs a warning.
        /// </summary>
        public void Terminate()
        {
            if (!_bIsTerminateFunctionRun && !_bIsFinishedRequestThread)
            {
                _bIsTerminateFunctionRun = true;

                // terminate
                SetTerminate();
                // disconnect
                if (!_bIsTerminateFunctionMessageShown && !_bIsFinishedRequestThread)
                {
                    _bIsTerminateFunctionMessageShown = true;
                }

                // The closing tag is sent only on a connected transport and never in firmware
                // mode. A send failure is ignored so that shutdown continues.
                if (_transport != null && _transport.Connected && _threadWorkingMode != OsmClientWorkingMode.Firmware)
                {
                    try
                    {
                        _transport?.Send("</xml_al>");
                    }
                    catch (Exception)
                    {
                    }
                }
                ResetTransport();

                ThreadTaskStop();

                // Cleared again so that a later Terminate call in the same session is not blocked.
                _bIsTerminateFunctionRun = false;
                ParserToNull();
            }
            else
            {
                _log.Warn("OSM Client already terminated");
            }
        }
    }
}
