/*
 * Bindable model for a PIR motion smart device that adds the basic state and alarm state, copied
 * once from the domain device at construction, to the shared smart-device fields.
 */
using GaltaLio.Domain.SmartDevices;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
	public class SmartDevicePIRObservable : SmartDeviceObservable, ISmartDeviceBasic, ISmartDeviceAlarm
	{
		#region Backing Data

		private int _basicState;

		private int _alarmState;
		#endregion

		#region Properties

		public int BasicState
		{
			get { return _basicState; }
			set { SetProperty(ref _basicState, value); }
		}

		public int AlarmState
		{
			get { return _alarmState; }
			set { SetProperty(ref _alarmState, value); }
		}

		#endregion

		public SmartDevicePIRObservable(SmartDevicePIR device)
	: base(device)
		{
			BasicState = device.BasicState;
			AlarmState = device.AlarmState;
		}
	}
}
