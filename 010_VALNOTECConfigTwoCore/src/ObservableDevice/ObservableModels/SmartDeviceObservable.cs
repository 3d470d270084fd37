/*
 * Bindable wrapper around a smart device for list and detail views. Setters raise change
 * notifications for the computed display strings that depend on them. The parameterless
 * constructor resolves the smart-device service from the MvvmCross IoC container; the copying
 * constructor chains to it, so the service exists before it loads advanced parameters. The
 * advanced parameter descriptors are then matched against the values stored on the underlying
 * domain device.
 */
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Services;
using VALNOTEC.Config.Two.Core.Models;
using MvvmCross;
using MvvmCross.ViewModels;
using System;
using System.Linq;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class SmartDeviceObservable : MvxNotifyPropertyChanged, ISmartDevice, ICloneable, IListItem
    {
        #region Backing Data

        private int _serialNumber;

        private int _productId;

        private int _typeId;

        private int _manufacturer;

        private int _node;

        private int _rule;

        private string _name;

        private SmartDeviceClass _class;

        private ICollection<SmartHomeTriggerObservable> _triggers;

        private bool _showTriggers;

        private readonly ISmartDeviceService _smartDeviceService;
        #endregion

        #region Properties
		
        public int SerialNumber
        {
            get => _serialNumber;
            set => SetProperty(ref _serialNumber, value);
        }

        public int ProductId
        {
            get => _productId;
            set => SetProperty(ref _productId, value);
        }

        /// <summary>
        /// DisplayName and TypeIdText are derived from TypeId, so both are raised here.
        /// </summary>
        public int TypeId
        {
            get => _typeId;
            set
            {
                SetProperty(ref _typeId, value);
                RaisePropertyChanged(() => DisplayName);
                RaisePropertyChanged(() => TypeIdText);
            }
        }

        /// <summary>
        /// Four-digit uppercase hex, e.g. 26 gives "001A".
        /// </summary>
        public string TypeIdText => TypeId.ToString("X4");

        public int Manufacturer
        {
            get => _manufacturer;
            set
            {
                SetProperty(ref _manufacturer, value);
                RaisePropertyChanged(() => DisplayName);
                RaisePropertyChanged(() => ManufacturerText);
            }
        }

        /// <summary>
        /// Computed through the smart-device service on every read, with no caching.
        /// </summary>
        public string ManufacturerText => _smartDeviceService.ProductIdToManufacturerName(Manufacturer);

        /// <summary>
        /// Can only be set inside this class, so it is fixed at construction.
        /// </summary>
        public int Node
        {
            get => _node;
            private set
            {
                SetProperty(ref _node, value);
                RaisePropertyChanged(() => DisplayName);
                RaisePropertyChanged(() => DisplayNameFull);
            }
        }

        public int Rule
        {
            get => _rule;
            set => SetProperty(ref _rule, value);
        }

        public string Name
        {
            get => _name;
            set 
            {
                SetProperty(ref _name, value);
                RaisePropertyChanged(() => DisplayNameFull);
            }
        }

        public SmartDeviceClass Class
        {
            get => _class;
            set => SetProperty(ref _class, value);
        }

        public ICollection<SmartHomeTriggerObservable> Triggers
        {
            get => _triggers;
            set => SetProperty(ref _triggers, value);
        }

        public bool ShowTriggers
        {
            get => _showTriggers;
            set => SetProperty(ref _showTriggers, value);
        }

        public SmartDevice BaseDevice { get; }

        public ICollection<SmartDeviceAdvancedParameter> AdvancedParameters { get; }

        #endregion

        public SmartDeviceObservable()
        {
            // Every constructor path resolves the service here, including the chained call from
            // the copying constructor.
            _smartDeviceService = Mvx.IoCProvider.Resolve<ISmartDeviceService>();

            Triggers = new ObservableCollection<SmartHomeTriggerObservable>();
        }

        public SmartDeviceObservable(ISmartDevice device)
            : this()
        {
            SerialNumber = device.SerialNumber;
            ProductId = device.ProductId;
            TypeId = device.TypeId;
            Manufacturer = device.Manufacturer;
            Node = device.Node;
            Rule = device.Rule;
            Name = device.Name;
            Class = device.Class;
            IconResourceName = device.IconResourceName;

            // Whatever the input type, BaseDevice is the same object cast as SmartDevice, and the
            // lines below read it and may change it.
            BaseDevice = device as SmartDevice;

            AdvancedParameters = _smartDeviceService.GetAdvancedParameters(BaseDevice);

            // Stored values are taken by index only when their count matches the descriptor count.
            // Otherwise, including when the stored list is null, the device's list is replaced
            // with the defaults. Example: 3 descriptors and 2 stored values reset the device to 3
            // default values.
            if (BaseDevice.AdvancedParameters?.Count == AdvancedParameters.Count)
            {
                for (var i = 0; i < AdvancedParameters.Count; i++)
                {
                    AdvancedParameters.ElementAt(i).Value = BaseDevice.AdvancedParameters[i];
                }
            }
            else
            {
                BaseDevice.AdvancedParameters = AdvancedParameters.Select(ap => ap.DefaultValue).ToList();
            }
        }

        public string IconResourceName { get; }

        public string DisplayName
        {
            // Manufacturer and TypeId as 4-digit hex and Node as 5-digit decimal. Manufacturer
            // 134, TypeId 3 and Node 12 give "0086-0003-00012".
            get => $"{Manufacturer:X4}-{TypeId:X4}-{Node:D5}";
        }

        private string DisplayNameReal
        {
            // A user-given Name wins unless it is null or whitespace.
            get => !string.IsNullOrWhiteSpace(Name) ? Name : DisplayName;
        }

        public string DisplayNameFull
        {
            // The ?? guard makes sure bindings get an empty string rather than null.
            get => DisplayNameReal ?? "";
        }

        public override string ToString()
        {
            return DisplayName;
        }

        /// <summary>
        /// Returns a copy of the underlying domain device, not a new observable. The result is null
        /// if that copy is not a SmartDevice.
        /// </summary>
        public virtual object Clone()
        {
            return BaseDevice.Clone() as SmartDevice;
        }
    }
}
