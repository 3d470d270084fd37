/*
 * Wraps a transmitter partition as a bindable model for list views. The copying constructor takes
 * id, name and exit and entry times from a `TransmitterPartition` and looks up its arming input in
 * a supplied input list. `Clone` turns the model back into a domain partition through
 * `PartitionFactory`. The `Id`, `Name` and `ArmingInput` setters also raise change notifications
 * for the properties computed from them, so views bound to `Number`, `DisplayName`,
 * `DisplayNameFull` or `ArmingInputName` refresh.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.Inputs;
using GaltaLio.Domain.Partitions;
using GaltaLio.Factories;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Core.Models.ListModels;
using MvvmCross.ViewModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class PartitionTransmitterObservable : MvxNotifyPropertyChanged, ITransmitterPartition, IListItem, IPartitionDisplayer
    {
        private short _id;

        private IList<ListItemPartitionModel> _partitionInfo;

        private string _name;

        private IInput _armingInput;

        private short _timeForExit;

        private short _timeForEntry;

        public short Id
        {
            get => _id;
            set
            {
                SetProperty(ref _id, value);
                // `Number` and `DisplayNameFull` are computed from `Id`, so they are announced
                // along with it.
                RaisePropertyChanged(() => Number);
                RaisePropertyChanged(() => DisplayNameFull);
            }
        }

        public IList<ListItemPartitionModel> PartitionInfo
        {
            get => _partitionInfo;
            set => SetProperty(ref _partitionInfo, value);
        }

        /// <summary>
        /// The shown number is one-based: an `Id` of 0 displays as 1.
        /// </summary>
        public short Number { get => (short)(Id + 1); }

        public string Name
        {
            get => _name;
            set
            {
                SetProperty(ref _name, value);
                RaisePropertyChanged(() => DisplayName);
                RaisePropertyChanged(() => DisplayNameFull);
            }
        }

        public IInput ArmingInput
        {
            get => _armingInput;
            set
            {
                SetProperty(ref _armingInput, value);
                RaisePropertyChanged(() => ArmingInputName);
            }
        }

        public string IconResourceName { get => "Home"; }

        /// <summary>
        /// Falls back to the resource text when no arming input is set.
        /// </summary>
        public string ArmingInputName { get => ArmingInput?.ToString() ?? GaltaLio.Resources.Resource.NoArmingInput; }

        public string DisplayName
        {
            get
            {
                // A name that is null or only whitespace counts as missing, so the default name is
                // built from the id instead.
                if (!String.IsNullOrEmpty(_name?.Trim()))
                    return _name;
                else
                    return CpxPartition.GetDefaultName(_id);
            }
        }

        public string DisplayNameFull { get => DisplayName ?? ""; }

        public short TimeForExit
        {
            get => _timeForExit;
            set => SetProperty(ref _timeForExit, value);
        }

        public short TimeForEntry
        {
            get => _timeForEntry;
            set => SetProperty(ref _timeForEntry, value);
        }

        /// <summary>
        /// Always reports false, and the setter discards any assigned value.
        /// </summary>
        public bool IsDefault
        {
            get => false;
            set
            {
            }
        }

        public PartitionTransmitterObservable()
        {
        }

        public PartitionTransmitterObservable(TransmitterPartition partition, IList<IInput> inputs, bool tamperInputAllowed)
        {
            Id = partition.Id;
            Name = partition.Name.StringClone();
            TimeForExit = partition.TimeForExit;
            TimeForEntry = partition.TimeForEntry;

            // The stored arming number is read two ways. With tamper inputs allowed it equals an
            // input `Id` and 0 is valid, so number 3 picks input 3. Otherwise it is one-based and
            // 0 leaves no arming input, so number 3 picks input 2. A negative number, or one that
            // no input matches, leaves `ArmingInput` null.
            if (tamperInputAllowed && partition.ArmingInputNumber >= 0)
                ArmingInput = inputs.FirstOrDefault(input => input.Id == partition.ArmingInputNumber);

            if (!tamperInputAllowed && partition.ArmingInputNumber > 0)
                ArmingInput = inputs.FirstOrDefault(input => input.Id == partition.ArmingInputNumber - 1);
        }

        public override string ToString()
        {
            return DisplayNameFull;
        }

        /// <summary>
        /// Builds a domain partition from this model's current values.
        /// </summary>
        public object Clone()
        {
            return PartitionFactory.GetTransmitterPartition(this);
        }
    }
}
