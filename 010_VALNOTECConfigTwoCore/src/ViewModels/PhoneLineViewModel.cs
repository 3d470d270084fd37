/*
 * Backs the phone line page of a device configuration. It builds two bindable groups of list
 * items, phone line settings and DTMF phone numbers, and which items they hold depends on the
 * device support flags read once at construction. When a NewConfigurationMessage arrives, it reads
 * memory map parameters from the current context's config into the item models. UpdateContext
 * writes those models back into a device's config by reading each parameter, changing it and
 * setting it again. Time parameters are held in tens of milliseconds and converted to seconds or
 * milliseconds for the combo boxes, and a stored zero means either "inactive" or "use the
 * default", depending on the field.
 */
using System.Collections.Generic;
using System.Linq;
using BrabeTia.MvvmApp.Messages;
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.Transmitter;
using GaltaLio.Models;
using GaltaLio.Services;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Messages;
using GaltaLio.Resources;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// Answers search and validate messages for this page and acts as an IContextUpdater, so the
    /// owner can ask it to push the page's values into a device config.
    /// </summary>
    public class PhoneLineViewModel : BaseViewModel, IContextUpdater
    {
        /// <summary>
        /// Bound to the view. Its Items list is filled in InitializeGroups and is swapped for a new
        /// list when external line items are prepended.
        /// </summary>
        public GroupListItemModel PhoneLineSettingsGroup
        {
            get => _phoneLineSettingsGroup;
            set => SetProperty(ref _phoneLineSettingsGroup, value);
        }
        private GroupListItemModel _phoneLineSettingsGroup = new GroupListItemModel
        {
            Text = Resource.PhoneLineSettings
        };
        /// <summary>
        /// Shown only when the device supports an external phone line. Loaded from and saved to a
        /// flag of TransmistterPhoneLineSettings.
        /// </summary>
        private CheckableListItemModel _isUseExternalPhoneLine = new CheckableListItemModel
        {
            Text = Resource.UseExternalPhoneLine
        };
        private CheckableListItemModel _isDisconnectExternalPhoneLine = new CheckableListItemModel
        {
            Text = Resource.DisconnectExternalPhoneLineWhenServerConnected
        };
        /// <summary>
        /// The first entry, TimeElement.INACTIVE, stands for a stored value of 0. The load code selects
        /// it directly rather than going through LoadValueFrom.
        /// </summary>
        private ComboBoxTimeItemModel _minimalTimeOfExternalPhoneLineVoltageAbsence = new ComboBoxTimeItemModel
        {
            Text = Resource.MinimalTimeOfExternalPhoneLineVoltageAbsence,
            ComboBoxItems = new List<object>
            {
                TimeElement.INACTIVE,
                TimeElement.MS_250,
                TimeElement.MS_300,
                TimeElement.MS_350,
                TimeElement.MS_500,
                TimeElement.MS_600,
                TimeElement.MS_700,
                TimeElement.MS_800,
                TimeElement.SEC_1,
                TimeElement.SEC_1_MS_200,
                TimeElement.SEC_1_MS_900,
                TimeElement.SEC_2,
                TimeElement.SEC_2_MS_100
            },
            CustomValueType = TimeValue.TimeType.SEC
        };
        /// <summary>
        /// Uses the same seconds-based choices as the voltage-absence field. A stored zero selects
        /// INACTIVE on load instead of going through LoadValueFrom.
        /// </summary>
        private ComboBoxTimeItemModel _reportOffHookTimeLongerThan = new ComboBoxTimeItemModel
        {
            Text = Resource.ReportOffHookTimeLongerThan,
            ComboBoxItems = new List<object>
            {
                TimeElement.INACTIVE,
                TimeElement.MS_250,
                TimeElement.MS_300,
                TimeElement.MS_350,
                TimeElement.MS_500,
                TimeElement.MS_600,
                TimeElement.MS_700,
                TimeElement.MS_800,
                TimeElement.SEC_1,
                TimeElement.SEC_1_MS_200,
                TimeElement.SEC_1_MS_900,
                TimeElement.SEC_2,
                TimeElement.SEC_2_MS_100
            },
            CustomValueType = TimeValue.TimeType.SEC
        };
        /// <summary>
        /// Follows the same load rule as the off-hook field: zero selects INACTIVE, any other value
        /// is matched through LoadValueFrom in seconds.
        /// </summary>
        private ComboBoxTimeItemModel _reportWhenIntervalsBetweenDialledDigits = new ComboBoxTimeItemModel
        {
            Text = Resource.ReportWhenIntervalsBetweenDialledDigits,
            ComboBoxItems = new List<object>
            {
                TimeElement.INACTIVE,
                TimeElement.MS_250,
                TimeElement.MS_300,
                TimeElement.MS_350,
                TimeElement.MS_500,
                TimeElement.MS_600,
                TimeElement.MS_700,
                TimeElement.MS_800,
                TimeElement.SEC_1,
                TimeElement.SEC_1_MS_200,
                TimeElement.SEC_1_MS_900,
                TimeElement.SEC_2,
                TimeElement.SEC_2_MS_100
            },
            CustomValueType = TimeValue.TimeType.SEC
        };
        /// <summary>
        /// Parent checkbox for the frequency field. One memory map value holds both the on/off
        /// state and the frequency, with zero meaning off.
        /// </summary>
        private CheckableListItemModel _isGenerateDialtone = new CheckableListItemModel
        {
            Text = Resource.GenerateDialtone
        };
        /// <summary>
        /// Frequency in Hz, limited to 1 to 2000. On save, the value is cast to ushort, which holds
        /// this whole range.
        /// </summary>
        private NumericListItemModel _generateDialtone = new NumericListItemModel
        {
            Text = Resource.Frequency,
            Min = 1,
            Max = 2000,
            Sufix = Resource.Hz
        };

        /// <summary>
        /// Offers no INACTIVE entry and works in milliseconds. The entries are not in ascending
        /// order, so the display order is exactly this list's order.
        /// </summary>
        private ComboBoxTimeItemModel _detectOffHookAfter = new ComboBoxTimeItemModel
        {
            Text = Resource.DetectOffHookAfter,
            ComboBoxItems = new List<object>
            {
                TimeElement.MS_50,
                TimeElement.MS_150,
                TimeElement.MS_300,
                TimeElement.MS_350,
                TimeElement.MS_100,
                TimeElement.MS_200,
                TimeElement.MS_500,
                TimeElement.MS_600,
                TimeElement.MS_700,
                TimeElement.MS_800,
                TimeElement.MS_900,
                TimeElement.SEC_1,
            },
            CustomValueType = TimeValue.TimeType.MS
        };

        /// <summary>
        /// Bound to the view. It holds the two number checkboxes, and each checkbox carries its own
        /// child settings.
        /// </summary>
        public GroupListItemModel DtmfPhoneNumbers
        {
            get => _dtmfPhoneNumbers;
            set => SetProperty(ref _dtmfPhoneNumbers, value);
        }
        private GroupListItemModel _dtmfPhoneNumbers = new GroupListItemModel
        {
            Text = Resource.DtmfPhoneNumbers
        };
        /// <summary>
        /// Enables the first DTMF number. When unchecked, save writes an empty number and a zero
        /// handshake delay.
        /// </summary>
        private CheckableListItemModel _isFirstDtmfPhoneNumber = new CheckableListItemModel
        {
            Text = Resource.FirstNumber
        };
        /// <summary>
        /// Its format is checked by Functions.IsPhoneNumber, and Validate reports it to
        /// ValidatorAssistant.
        /// </summary>
        private PhoneNumberListItemModel _firstDtmfPhoneNumber = new PhoneNumberListItemModel(15)
        {
            Text = Resource.PhoneNumber,
            ValueRegexAction = Functions.IsPhoneNumber
        };
        /// <summary>
        /// Offers handshake delay choices in milliseconds with no INACTIVE entry, because a stored
        /// zero is replaced by the parameter's default on load.
        /// </summary>
        private ComboBoxTimeItemModel _firstHandshakeDelay = new ComboBoxTimeItemModel
        {
            Text = Resource.HandshakeDelay,
            ComboBoxItems = new List<object>
            {
                TimeElement.MS_300,
                TimeElement.MS_350,
                TimeElement.MS_100,
                TimeElement.MS_200,
                TimeElement.MS_500,
                TimeElement.MS_600,
                TimeElement.MS_700,
                TimeElement.MS_800,
                TimeElement.MS_900,
                TimeElement.SEC_1,
                TimeElement.SEC_1_MS_100
            },
            CustomValueType = TimeValue.TimeType.MS
        };

        /// <summary>
        /// Holds ContactID and SIA. SIA is removed from this list when the device reports
        /// NoSiaProtocol.
        /// </summary>
        private ComboBoxListItemModel _firstProtocol = new ComboBoxListItemModel
        {
            Text = Resource.Protocol,
            ComboBoxItems = new List<object> { ProtocolType.ContactID, ProtocolType.SIA },
        };
        /// <summary>
        /// Visible only while the first number is enabled and ContactID is selected (see
        /// AddActions). Its checked state is saved whether or not it is shown.
        /// </summary>
        private CheckableListItemModel _isFirstCrcChecking = new CheckableListItemModel
        {
            Text = Resource.CrcChecking
        };
        /// <summary>
        /// Added to the first number's children only when SmsMode is supported, and read or written
        /// only in that case.
        /// </summary>
        private CheckableListItemModel _isFirstAllowSmsSending = new CheckableListItemModel
        {
            Text = Resource.AllowSmsSending
        };
        /// <summary>
        /// Appended to the first number's children only when ExternalPhoneLine is supported.
        /// </summary>
        private CheckableListItemModel _isFirstTransmitDataWhenExternalPhoneLineIsAvaliable = new CheckableListItemModel
        {
            Text = Resource.TransmitDataWhenExternalPhoneLineIsAvailable
        };

        /// <summary>
        /// Mirrors the first number's checkbox. All of its children follow the same support rules
        /// as the first number's children.
        /// </summary>
        private CheckableListItemModel _isSecondDtmfPhoneNumber = new CheckableListItemModel
        {
            Text = Resource.SecondNumber
        };
        private PhoneNumberListItemModel _secondDtmfPhoneNumber = new PhoneNumberListItemModel(15)
        {
            Text = Resource.PhoneNumber,
            ValueRegexAction = Functions.IsPhoneNumber
        };
        private ComboBoxTimeItemModel _secondHandshakeDelay = new ComboBoxTimeItemModel
        {
            Text = Resource.HandshakeDelay,
            ComboBoxItems = new List<object>
            {
                TimeElement.MS_300,
                TimeElement.MS_350,
                TimeElement.MS_100,
                TimeElement.MS_200,
                TimeElement.MS_500,
                TimeElement.MS_600,
                TimeElement.MS_700,
                TimeElement.MS_800,
                TimeElement.MS_900,
                TimeElement.SEC_1,
                TimeElement.SEC_1_MS_100
            },
            CustomValueType = TimeValue.TimeType.MS
        };
        private ComboBoxListItemModel _secondProtocol = new ComboBoxListItemModel
        {
            Text = Resource.Protocol,
            ComboBoxItems = new List<object> { ProtocolType.ContactID, ProtocolType.SIA },
        };
        private CheckableListItemModel _isSecondCrcChecking = new CheckableListItemModel
        {
            Text = Resource.CrcChecking
        };
        private CheckableListItemModel _isSecondAllowSmsSending = new CheckableListItemModel
        {
            Text = Resource.AllowSmsSending
        };
        private CheckableListItemModel _isSecondTransmitDataWhenExternalPhoneLineIsAvaliable = new CheckableListItemModel
        {
            Text = Resource.TransmitDataWhenExternalPhoneLineIsAvailable
        };
        /// <summary>
        /// Appended at the end of the settings group only when PhoneLineNonVolatileEvents is
        /// supported. It is stored in TransmistterPhoneLineSettings whether or not the external
        /// line is supported.
        /// </summary>
        private CheckableListItemModel _enableNonVolatileEvents = new CheckableListItemModel
        {
            Text = Resource.EnableNonVolatileEventsPhoneLine
        };

        /// <summary>
        /// Supplies the Support flags that shape the groups, and the Config that Initialize reads
        /// from.
        /// </summary>
        private readonly IDataContext _context;
        /// <summary>
        /// Reads and writes typed parameters of a memory map Config.
        /// </summary>
        private readonly IMemoryMapService _memoryMapService;

        /// <summary>
        /// Builds the groups before wiring the actions and the subscriptions. Item values stay at
        /// their initial state until the first NewConfigurationMessage is handled.
        /// </summary>
        public PhoneLineViewModel(IDataContext context, IMemoryMapService memoryMapService)
        {
            _context = context;
            _memoryMapService = memoryMapService;
            // Reads support flags from the current context at this point. The item layout is not
            // rebuilt later, even if the context changes.
            InitializeGroups();
            AddActions();
            // Subscribes with strong references, and keeps the tokens in _subscriptionTokens,
            // which holds the subscriptions.
            _subscriptionTokens.Add(_messenger.Subscribe<NewConfigurationMessage>(Initialize, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<SearchMessage>(Search, MvxReference.Strong));
            _subscriptionTokens.Add(_messenger.Subscribe<ValidateMessage>(Validate, MvxReference.Strong));
        }

        /// <summary>
        /// Also used as the header of this page's search results.
        /// </summary>
        public override string Title => Resource.PhoneLine;

        /// <summary>
        /// Attaches the rule that decides whether the CRC checkbox is shown to each protocol combo.
        /// The rule runs when the protocol's state changes.
        /// </summary>
        private void AddActions()
        {
            _firstProtocol.ChangeStateAction = () =>
              {
                  // Shows CRC checking only when the first number is enabled and ContactID is
                  // selected. The selected item is unboxed directly as a ProtocolType.
                  _isFirstCrcChecking.IsVisible = _isFirstDtmfPhoneNumber.Checked && (ProtocolType)_firstProtocol.SelectedItem == ProtocolType.ContactID;
              };
            _secondProtocol.ChangeStateAction = () =>
            {
                _isSecondCrcChecking.IsVisible = _isSecondDtmfPhoneNumber.Checked && (ProtocolType)_secondProtocol.SelectedItem == ProtocolType.ContactID;
            };
        }

        /// <summary>
        /// Passes both phone number fields, whatever their checkbox state, together with the
        /// breadcrumb path the user sees. ValidatorAssistant decides whether each one is wrong and
        /// adds it to the message.
        /// </summary>
        private void Validate(ValidateMessage message)
        {
            ValidatorAssistant.AddIfWrong(message, _firstDtmfPhoneNumber, Resource.PhoneLine + " -> " + Resource.DtmfPhoneNumbers, this);
            ValidatorAssistant.AddIfWrong(message, _secondDtmfPhoneNumber, Resource.PhoneLine + " -> " + Resource.DtmfPhoneNumbers, this);
        }

        /// <summary>
        /// Builds the nested item lists from the support flags. The order of the steps sets the
        /// order of the rows.
        /// </summary>
        private void InitializeGroups()
        {
            _isGenerateDialtone.Items = new List<ListItemModel>
                {
                    _generateDialtone,
                };

            // Holds the base rows that every device shows. Optional rows are appended or prepended
            // below.
            PhoneLineSettingsGroup.Items = new List<ListItemModel>
                {
                    _reportOffHookTimeLongerThan,
                    _reportWhenIntervalsBetweenDialledDigits,
                    _isGenerateDialtone,
                    _detectOffHookAfter
                };

            // Appends the non-volatile row to the base list before the external-line concat, so it
            // survives when the list is replaced and stays last.
            if (_context.CurrentContext.Properties.Support.PhoneLineNonVolatileEvents)
            {
                PhoneLineSettingsGroup.Items.Add(_enableNonVolatileEvents);
            }

            // Puts the three external line rows in front of the others. With both flags set, the
            // order is: use external, disconnect, minimal voltage absence, off-hook, digit
            // intervals, dialtone, detect off-hook, non-volatile events.
            if (_context.CurrentContext.Properties.Support.ExternalPhoneLine)
            {
                PhoneLineSettingsGroup.Items = new ListItemModel[]
                {
                    _isUseExternalPhoneLine,
                    _isDisconnectExternalPhoneLine,
                    _minimalTimeOfExternalPhoneLineVoltageAbsence
                }
                .Concat(PhoneLineSettingsGroup.Items).ToList();
            }

            // The first number's children start with all five common rows, and the SMS row is
            // taken out afterwards when SMS is not supported.
            _isFirstDtmfPhoneNumber.Items = new List<ListItemModel>
            {
                _firstDtmfPhoneNumber,
                _firstHandshakeDelay,
                _firstProtocol,
                _isFirstCrcChecking,
                _isFirstAllowSmsSending
            };

            if (!_context.CurrentContext.Properties.Support.SmsMode)
            {
                _isFirstDtmfPhoneNumber.Items.Remove(_isFirstAllowSmsSending);
            }

            // Appended after the SMS removal, so when the transmit row is present it is always the
            // last child.
            if (_context.CurrentContext.Properties.Support.ExternalPhoneLine)
            {
                _isFirstDtmfPhoneNumber.Items.Add(_isFirstTransmitDataWhenExternalPhoneLineIsAvaliable);
            }

            _isSecondDtmfPhoneNumber.Items = new List<ListItemModel>
            {
                _secondDtmfPhoneNumber,
                _secondHandshakeDelay,
                _secondProtocol,
                _isSecondCrcChecking,
                _isSecondAllowSmsSending
            };

            // Removes SIA from both combo lists, which leaves ContactID as the only choice.
            if (_context.CurrentContext.Properties.Support.NoSiaProtocol)
            {
                _firstProtocol.ComboBoxItems.Remove(ProtocolType.SIA);
                _secondProtocol.ComboBoxItems.Remove(ProtocolType.SIA);
            }

            if (!_context.CurrentContext.Properties.Support.SmsMode)
            {
                _isSecondDtmfPhoneNumber.Items.Remove(_isSecondAllowSmsSending);
            }

            if (_context.CurrentContext.Properties.Support.ExternalPhoneLine)
            {
                _isSecondDtmfPhoneNumber.Items.Add(_isSecondTransmitDataWhenExternalPhoneLineIsAvaliable);
            }

            // The group holds only the two checkboxes. Their numbers and options appear as each
            // checkbox's Items.
            DtmfPhoneNumbers.Items = new List<ListItemModel>
            {
                _isFirstDtmfPhoneNumber,
                _isSecondDtmfPhoneNumber
            };
        }

        /// <summary>
        /// Collects matches from both groups under one header and adds the result group to the
        /// message on every call, whether or not anything matched.
        /// </summary>
        private void Search(SearchMessage message)
        {
            var searchedElementsGroup = new SearchedElementsGroup
            {
                Header = Title
            };
            SearchAssistant.AddGroup(this, _phoneLineSettingsGroup, searchedElementsGroup, message.SearchText);
            SearchAssistant.AddGroup(this, _dtmfPhoneNumbers, searchedElementsGroup, message.SearchText);
            message.SearchElementsGroups.Add(searchedElementsGroup);
        }

        /// <summary>
        /// Ignores the message's content and always loads from the context's current Config. Phone
        /// line settings are loaded first, then the DTMF numbers.
        /// </summary>
        private void Initialize(NewConfigurationMessage obj)
        {
            var config = _context.CurrentContext.Config;
            InitializePhoneLineSettings(config);
            InitializeDtmfPhoneNumbers(config);
        }
        /// <summary>
        /// Each time parameter is converted from tens of milliseconds into the unit of its combo.
        /// Zero is treated as a special case before LoadValueFrom is called.
        /// </summary>
        private void InitializePhoneLineSettings(GaltaLio.Domain.MemoryMap.Config config)
        {
            if (_context.CurrentContext.Properties.Support.ExternalPhoneLine)
            {
                // Read once, and used for both external line flags and, when supported, the
                // non-volatile flag.
                var transmistterPhoneLineSettings = _memoryMapService.GetParam<TransmistterPhoneLineSettings>(config);

                _isUseExternalPhoneLine.Checked = transmistterPhoneLineSettings.IsUseExternalPhoneLine;
                _isDisconnectExternalPhoneLine.Checked = transmistterPhoneLineSettings.IsDisconnectExternalPhoneLine;

                // Inside this branch, the non-volatile flag is read only when the external line is
                // also supported. Without external line support, the checkbox is loaded after
                // this branch instead.
                if (_context.CurrentContext.Properties.Support.PhoneLineNonVolatileEvents)
                {
                    _enableNonVolatileEvents.Checked = transmistterPhoneLineSettings.EnableNonVolatileEvents;
                }

                // A converted value of zero selects INACTIVE. Any other value is matched against
                // the items by LoadValueFrom in seconds.
                var minimalTimeOfExternalPhoneLineVoltageAbsence = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<TransmitterMinimalTimeOfExternalPhoneLineVoltageAbsence>(config).Value);
                if (minimalTimeOfExternalPhoneLineVoltageAbsence == 0)
                {
                    _minimalTimeOfExternalPhoneLineVoltageAbsence.SelectedItem = TimeElement.INACTIVE;
                }
                else
                {
                    _minimalTimeOfExternalPhoneLineVoltageAbsence.LoadValueFrom(minimalTimeOfExternalPhoneLineVoltageAbsence, false);
                }
            }

            // The opposite case of the branch above, so the non-volatile flag is loaded exactly
            // once whenever that feature is supported.
            if (!_context.CurrentContext.Properties.Support.ExternalPhoneLine && _context.CurrentContext.Properties.Support.PhoneLineNonVolatileEvents)
            {
                _enableNonVolatileEvents.Checked = _memoryMapService.GetParam<TransmistterPhoneLineSettings>(config).EnableNonVolatileEvents;
            }

            // Zero selects INACTIVE. A nonzero value is converted to seconds and loaded into the
            // combo.
            var reportOffHookTimeLongerThan = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<TransmitterReportOffHookTimeLongerThan>(config).Value);
            if (reportOffHookTimeLongerThan == 0)
            {
                _reportOffHookTimeLongerThan.SelectedItem = TimeElement.INACTIVE;
            }
            else
            {
                _reportOffHookTimeLongerThan.LoadValueFrom(reportOffHookTimeLongerThan, false);
            }

            // Uses the same zero-means-INACTIVE rule as the off-hook report.
            var reportWhenIntervalsBetweenDialledDigits = Converters.TenMilisecondsToSeconds(_memoryMapService.GetParam<TransmitterReportWhenIntervalsBetweenDialledDigits>(config).Value);
            if (reportWhenIntervalsBetweenDialledDigits == 0)
            {
                _reportWhenIntervalsBetweenDialledDigits.SelectedItem = TimeElement.INACTIVE;
            }
            else
            {
                _reportWhenIntervalsBetweenDialledDigits.LoadValueFrom(reportWhenIntervalsBetweenDialledDigits, false);
            }

            // Treats zero as "dialtone off". In that case the frequency box shows DefaultValue, so
            // turning the checkbox on offers a value. A stored 425 checks the box and shows 425.
            var isGenerateDialtone = _memoryMapService.GetParam<TransmitterGenerateDialtone>(config).Value;
            _isGenerateDialtone.Checked = isGenerateDialtone != 0;
            _generateDialtone.Value = isGenerateDialtone == 0 ? TransmitterGenerateDialtone.DefaultValue : isGenerateDialtone;

            // A stored zero is replaced by DetectOffHookAfter.DefaultValue before being converted
            // to milliseconds, so the combo never loads a zero.
            var config145DelayDetectsSeizureAndStartsMonitoringPhoneLine = _memoryMapService.GetParam<DetectOffHookAfter>(config).Value;
            if (config145DelayDetectsSeizureAndStartsMonitoringPhoneLine == 0) config145DelayDetectsSeizureAndStartsMonitoringPhoneLine = DetectOffHookAfter.DefaultValue;
            _detectOffHookAfter.LoadValueFrom(Converters.TenMilisecondsToMiliseconds(config145DelayDetectsSeizureAndStartsMonitoringPhoneLine), false);

        }
        /// <summary>
        /// A number counts as enabled when its stored string is non-empty. Handshake delays fall
        /// back to their defaults when zero, and option flags load only for the features the device
        /// supports.
        /// </summary>
        private void InitializeDtmfPhoneNumbers(GaltaLio.Domain.MemoryMap.Config config)
        {
            var firstDtmfPhoneNumber = _memoryMapService.GetParam<FirstDtmfPhoneNumber>(config).Value;
            // Both null and empty strings leave the checkbox unchecked. The field still receives
            // the raw value.
            _isFirstDtmfPhoneNumber.Checked = !string.IsNullOrEmpty(firstDtmfPhoneNumber);
            _firstDtmfPhoneNumber.Value = firstDtmfPhoneNumber;

            var secondDtmfPhoneNumber = _memoryMapService.GetParam<SecondDtmfPhoneNumber>(config).Value;
            _isSecondDtmfPhoneNumber.Checked = !string.IsNullOrEmpty(secondDtmfPhoneNumber);
            _secondDtmfPhoneNumber.Value = secondDtmfPhoneNumber;

            // A zero delay, which is also what save writes for a disabled number, is replaced by
            // the converted default before the combo is loaded.
            var firstHandshakeDelay = Converters.TenMilisecondsToMiliseconds(_memoryMapService.GetParam<TransmitterFirstHandshakeDelay>(config).Value);
            firstHandshakeDelay = firstHandshakeDelay == 0 ? Converters.TenMilisecondsToMiliseconds(TransmitterFirstHandshakeDelay.DefaultValue) : firstHandshakeDelay;
            _firstHandshakeDelay.LoadValueFrom(firstHandshakeDelay, false);

            var secondHandshakeDelay = Converters.TenMilisecondsToMiliseconds(_memoryMapService.GetParam<TransmitterSecondHandshakeDelay>(config).Value);
            secondHandshakeDelay = secondHandshakeDelay == 0 ? Converters.TenMilisecondsToMiliseconds(TransmitterSecondHandshakeDelay.DefaultValue) : secondHandshakeDelay;
            _secondHandshakeDelay.LoadValueFrom(secondHandshakeDelay, false);

            // The stored protocol is assigned as the selected item directly, without checking it
            // against the combo's current list.
            _firstProtocol.SelectedItem = _memoryMapService.GetParam<TransmitterFirstDtmfProtocol>(config).Protocol;
            _secondProtocol.SelectedItem = _memoryMapService.GetParam<TransmitterSecondDtmfProtocol>(config).Protocol;

            // One options parameter holds the CRC, SMS and external-line flags for the first
            // number. CRC is always loaded, and the others only with their support flags.
            var transmitterFirstDtmfPhoneNumberOptions = _memoryMapService.GetParam<TransmitterFirstDtmfPhoneNumberOptions>(config);
            _isFirstCrcChecking.Checked = transmitterFirstDtmfPhoneNumberOptions.IsCrcChecking;
            if (_context.CurrentContext.Properties.Support.SmsMode)
            {
                _isFirstAllowSmsSending.Checked = transmitterFirstDtmfPhoneNumberOptions.IsAllowSmsSending;
            }

            if (_context.CurrentContext.Properties.Support.ExternalPhoneLine)
            {
                _isFirstTransmitDataWhenExternalPhoneLineIsAvaliable.Checked = transmitterFirstDtmfPhoneNumberOptions.IsTransmitDataWhenExternalPhoneLineIsAvaliable;
            }

            // Uses the same rules as the first number's options, applied to the second number's
            // parameter.
            var transmitterSecondDtmfPhoneNumberOptions = _memoryMapService.GetParam<TransmitterSecondDtmfPhoneNumberOptions>(config);
            _isSecondCrcChecking.Checked = transmitterSecondDtmfPhoneNumberOptions.IsCrcChecking;
            if (_context.CurrentContext.Properties.Support.SmsMode)
            {
                _isSecondAllowSmsSending.Checked = transmitterSecondDtmfPhoneNumberOptions.IsAllowSmsSending;
            }

            if (_context.CurrentContext.Properties.Support.ExternalPhoneLine)
            {
                _isSecondTransmitDataWhenExternalPhoneLineIsAvaliable.Checked = transmitterSecondDtmfPhoneNumberOptions.IsTransmitDataWhenExternalPhoneLineIsAvaliable;
            }
        }
        /// <summary>
        /// Writes into the given device's Config, while the support flags still come from
        /// _context.CurrentContext. Phone line settings are written before the DTMF numbers.
        /// </summary>
        public void UpdateContext(IDevice device, bool validates = true)
        {
            var config = device.Config;
            UpdatePhoneLineSettings(config);
            UpdateDtmfPhoneNumbers(config);
        }
        /// <summary>
        /// Composite parameters are read, changed and written back, so fields this page does not
        /// own keep their stored values.
        /// </summary>
        private void UpdatePhoneLineSettings(GaltaLio.Domain.MemoryMap.Config config)
        {
            if (_context.CurrentContext.Properties.Support.ExternalPhoneLine)
            {
                // Reading the current parameter first keeps any bits that these three checkboxes
                // do not cover.
                var transmistterPhoneLineSettings = _memoryMapService.GetParam<TransmistterPhoneLineSettings>(config);
                transmistterPhoneLineSettings.IsUseExternalPhoneLine = _isUseExternalPhoneLine.Checked;
                transmistterPhoneLineSettings.IsDisconnectExternalPhoneLine = _isDisconnectExternalPhoneLine.Checked;
                if (_context.CurrentContext.Properties.Support.PhoneLineNonVolatileEvents)
                {
                    transmistterPhoneLineSettings.EnableNonVolatileEvents = _enableNonVolatileEvents.Checked;
                }

                _memoryMapService.SetParam(config, transmistterPhoneLineSettings);

                // Takes the selected value in seconds and converts it back to tens of milliseconds
                // for storage.
                var minimalTimeOfExternalPhoneLineVoltageAbsence = _minimalTimeOfExternalPhoneLineVoltageAbsence.SelectedValueInCustomValueType.Value;
                _memoryMapService.SetParam<TransmitterMinimalTimeOfExternalPhoneLineVoltageAbsence>(config, (uint)Converters.SecondsToTenMiliseconds(minimalTimeOfExternalPhoneLineVoltageAbsence));
            }

            // Complements the external-line branch, so the non-volatile flag is written once
            // whenever it is supported, whether or not the external line is.
            if (!_context.CurrentContext.Properties.Support.ExternalPhoneLine && _context.CurrentContext.Properties.Support.PhoneLineNonVolatileEvents)
            {
                var phoneLineSettings = _memoryMapService.GetParam<TransmistterPhoneLineSettings>(config);
                phoneLineSettings.EnableNonVolatileEvents = _enableNonVolatileEvents.Checked;
                _memoryMapService.SetParam(config, phoneLineSettings);
            }

            // Takes the seconds value from the combo and converts it back to tens of milliseconds.
            var reportOffHookTimeLongerThan = _reportOffHookTimeLongerThan.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterReportOffHookTimeLongerThan>(config, (uint)Converters.SecondsToTenMiliseconds(reportOffHookTimeLongerThan));

            var reportWhenIntervalsBetweenDialledDigits = _reportWhenIntervalsBetweenDialledDigits.SelectedValueInCustomValueType.Value;
            _memoryMapService.SetParam<TransmitterReportWhenIntervalsBetweenDialledDigits>(config, (uint)Converters.SecondsToTenMiliseconds(reportWhenIntervalsBetweenDialledDigits));

            // Unchecked writes zero, which the load reads as "off". Checked writes the frequency,
            // which Min and Max keep at 1 or above, so it cannot be mistaken for off.
            _memoryMapService.SetParam<TransmitterGenerateDialtone>(config, !_isGenerateDialtone.Checked ? 0 : (ushort)_generateDialtone.Value);

            var config145DelayDetectsSeizureAndStartsMonitoringPhoneLine = _detectOffHookAfter.SelectedValueInCustomValueType.Value;
            // A selection of 100 ms is stored as zero. On the next load, zero is replaced by
            // DetectOffHookAfter.DefaultValue, so this selection comes back as the converted
            // default.
            if (config145DelayDetectsSeizureAndStartsMonitoringPhoneLine == 100) config145DelayDetectsSeizureAndStartsMonitoringPhoneLine = 0;
            _memoryMapService.SetParam<DetectOffHookAfter>(config, (uint)Converters.MilisecondsToTenMiliseconds(config145DelayDetectsSeizureAndStartsMonitoringPhoneLine));
        }
        /// <summary>
        /// A disabled number is saved as an empty string with a zero handshake delay. Its protocol
        /// and option flags are still written from the current controls.
        /// </summary>
        private void UpdateDtmfPhoneNumbers(GaltaLio.Domain.MemoryMap.Config config)
        {
            _memoryMapService.SetParam<FirstDtmfPhoneNumber>(config, _isFirstDtmfPhoneNumber.Checked ? _firstDtmfPhoneNumber.Value : string.Empty);
            _memoryMapService.SetParam<SecondDtmfPhoneNumber>(config, _isSecondDtmfPhoneNumber.Checked ? _secondDtmfPhoneNumber.Value : string.Empty);

            // Zero for a disabled number is what the load later replaces with the default delay.
            var firstHandshakeDelay = _isFirstDtmfPhoneNumber.Checked ? _firstHandshakeDelay.SelectedValueInCustomValueType.Value : 0;
            _memoryMapService.SetParam<TransmitterFirstHandshakeDelay>(config, (uint)Converters.MilisecondsToTenMiliseconds(firstHandshakeDelay));

            var secondHandshakeDelay = _isSecondDtmfPhoneNumber.Checked ? _secondHandshakeDelay.SelectedValueInCustomValueType.Value : 0;
            _memoryMapService.SetParam<TransmitterSecondHandshakeDelay>(config, (uint)Converters.MilisecondsToTenMiliseconds(secondHandshakeDelay));

            // Read, changed and written back, so only the Protocol field of this parameter is
            // changed.
            var firstProtocol = _memoryMapService.GetParam<TransmitterFirstDtmfProtocol>(config);
            firstProtocol.Protocol = (ProtocolType)_firstProtocol.SelectedItem;
            _memoryMapService.SetParam(config, firstProtocol);

            var secondProtocol = _memoryMapService.GetParam<TransmitterSecondDtmfProtocol>(config);
            secondProtocol.Protocol = (ProtocolType)_secondProtocol.SelectedItem;
            _memoryMapService.SetParam(config, secondProtocol);

            // CRC is written even when hidden. The SMS and external-line flags are set only when
            // supported, so otherwise they keep the values already in the config.
            var transmitterFirstDtmfPhoneNumberOptions = _memoryMapService.GetParam<TransmitterFirstDtmfPhoneNumberOptions>(config);
            transmitterFirstDtmfPhoneNumberOptions.IsCrcChecking = _isFirstCrcChecking.Checked;
            if (_context.CurrentContext.Properties.Support.SmsMode)
            {
                transmitterFirstDtmfPhoneNumberOptions.IsAllowSmsSending = _isFirstAllowSmsSending.Checked;
            }

            if (_context.CurrentContext.Properties.Support.ExternalPhoneLine)
            {
                transmitterFirstDtmfPhoneNumberOptions.IsTransmitDataWhenExternalPhoneLineIsAvaliable = _isFirstTransmitDataWhenExternalPhoneLineIsAvaliable.Checked;
            }
            _memoryMapService.SetParam(config, transmitterFirstDtmfPhoneNumberOptions);

            var transmitterSecondDtmfPhoneNumberOptions = _memoryMapService.GetParam<TransmitterSecondDtmfPhoneNumberOptions>(config);
            transmitterSecondDtmfPhoneNumberOptions.IsCrcChecking = _isSecondCrcChecking.Checked;
            if (_context.CurrentContext.Properties.Support.SmsMode)
            {
                transmitterSecondDtmfPhoneNumberOptions.IsAllowSmsSending = _isSecondAllowSmsSending.Checked;
            }

            if (_context.CurrentContext.Properties.Support.ExternalPhoneLine)
            {
                transmitterSecondDtmfPhoneNumberOptions.IsTransmitDataWhenExternalPhoneLineIsAvaliable = _isSecondTransmitDataWhenExternalPhoneLineIsAvaliable.Checked;
            }
            _memoryMapService.SetParam(config, transmitterSecondDtmfPhoneNumberOptions);
        }
    }
}
