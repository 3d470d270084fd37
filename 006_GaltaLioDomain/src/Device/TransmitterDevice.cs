/*
 * Base for transmitter models. It holds their partition, channel profile, monitoring event and SMS
 * test message collections, and builds default display names for inputs and outputs. The naming
 * methods read Properties.Support and Counts, which each model constructor sets, and a non-blank
 * input name is returned as it is instead of a generated one.
 */
using System.Collections.Generic;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Monitoring.MonitoringEvent;
using GaltaLio.Domain.Monitoring.MonitoringEvent.Transmitter;
using GaltaLio.Domain.Outputs;
using GaltaLio.Resources;

namespace GaltaLio.Domain.Device
{
    public abstract class TransmitterDevice : Device, ITransmitterDevice, IInputFormattingDevice
    {
        public ICollection<Partitions.TransmitterPartition> Partitions { get; set; }
        public ICollection<Profile.ConnectionChannelProfile> ConnectionChannelProfiles { get; set; }

        public TransmitterMonitoringEvents MonitoringEvents { get; set;  }

        public ICollection<TransmitterEventSmsNotification> SmsTestMessages { get; set; }

        /// <summary>
        /// Starts every collection empty, so they are not null after construction.
        /// </summary>
        public TransmitterDevice()
        {
            Partitions = new List<Partitions.TransmitterPartition>();
            MonitoringEvents = new TransmitterMonitoringEvents();
            ConnectionChannelProfiles = new List<Profile.ConnectionChannelProfile>();
            SmsTestMessages = new List<TransmitterEventSmsNotification>();
        }

        public virtual string FormatOutputName(IOutput output)
        {
            string template = Resource.OutputDefaultNameTemplate;
            // Ids are zero-based; a null output is treated as id 0, giving number 1.
            int number = (output?.Id ?? 0) + 1;
            // Threshold for the OUT form. With TamperInput off, numbers 1 and 2 become "1 (OUT1)"
            // and "2 (OUT2)", and number 3 becomes "3 (NC-NO-C)"; with it on, only number 1 keeps
            // the OUT form.
            int tamper = (Properties.Support.TamperInput ? 1 : 2);
            string clipper = number > tamper
                                 ? $"{number} (NC-NO-C)"
                                 : $"{number} (OUT{number})";
            // Checked last, so a bidirectional line overrides the form chosen above. For example,
            // on LX30b, output id 5 gives number 6 ≤ 8, so the line template is used with "6".
            if (Properties.Support.BidirectionalIO && number <= Counts.BidirectionalInputsOutputs)
            {
                template = Resource.LineOutputDefaultNameTemplate;
                clipper = $"{number}";
            }

            return string.Format(template, clipper);
        }

        public virtual string FormatOutputNameShort(IOutput output)
        {
            int number = (output?.Id ?? 0) + 1;
            int tamper = (Properties.Support.TamperInput ? 1 : 2);

            // Short form: with TamperInput off, number 3 gives "NC3-NO3-C3" and number 2 gives
            // "OUT2".
            var clipper = number > tamper
                              ? $"NC{number}-NO{number}-C{number}"
                              : $"OUT{number}";
            if (Properties.Support.BidirectionalIO && number <= Counts.BidirectionalInputsOutputs)
            {
                clipper = $"I/O {number}";
            }
            return clipper;
        }


        public virtual string FormatInputName(IInput input)
        {
            // Only a null, empty or whitespace name gets a generated label. A null input also
            // lands here, so input.Name below is reached only for a non-null input.
            if (string.IsNullOrEmpty(input?.Name?.Trim()))
            {
                string temp = Resource.InputDefaultNameTemplate;
                int number = (input?.Id ?? 0) + 1;
                string clipper = $"IN{number}";

                if (Properties.Support.TamperInput)
                {
                    // With TamperInput set and WiredInputs 9, id 8 gives number 9 and "TMP", and
                    // id 9 gives number 10 and "IN9", so the labels after the tamper input skip
                    // it.
                    if (number == Counts.WiredInputs)
                        clipper = "TMP";
                    if (number > Counts.WiredInputs)
                        clipper = $"IN{number - 1}"; // input counts from 0
                }


                // Applied after the tamper rule, so a bidirectional number keeps the line form
                // even if it equals WiredInputs.
                if (Properties.Support.BidirectionalIO && number <= Counts.BidirectionalInputsOutputs)
                {
                    temp = Resource.LineInputDefaultNameTemplate;
                    clipper = $"{number}";
                }

                return string.Format(temp, clipper);
            }

            return input.Name;
        }

        public virtual string FormatInputNameShort(IInput input)
        {
            // Same numbering rules as FormatInputName, but it returns the bare label without a
            // template.
            if (string.IsNullOrEmpty(input?.Name?.Trim()))
            {
                int number = (input?.Id ?? 0) + 1;
                string clipper = $"IN{number}";
                if (Properties.Support.TamperInput)
                {
                    if (number == Counts.WiredInputs)
                        clipper = "TMP";
                    if (number > Counts.WiredInputs) 
                        clipper = $"IN{number - 1}"; // input counts from 0
                }

                if (Properties.Support.BidirectionalIO && number <= Counts.BidirectionalInputsOutputs)
                {
                    clipper = $"I/O {number}";
                }
                return clipper;
            }

            return input.Name;
        }
    }
}
