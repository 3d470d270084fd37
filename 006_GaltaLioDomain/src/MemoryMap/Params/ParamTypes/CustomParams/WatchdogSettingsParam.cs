/*
 * Groups a watchdog timeout dword and an options parameter for one WatchdogType, and picks a
 * default timeout for each type. Both child parameters are created by reflection, with the enum
 * value as their index. They are added to the group's Items only when the type is not Unknown.
 */
using System;

namespace GaltaLio.Domain.MemoryMap.Params.ParamTypes.CustomParams
{
    public abstract class WatchdogSettingsParam<TTimeoutParam, TOptionsParam> : GroupParam
        where TTimeoutParam : DwordParam
        where TOptionsParam : WatchdogOptionsParam
    {
        public WatchdogType WatchdogType { get; }

        public DwordParam Timeout { get; }

        public WatchdogOptionsParam Options { get; set; }

        public uint DefaultTimeout { get; }

        public WatchdogSettingsParam(WatchdogType watchdogType)
        {
            this.WatchdogType = watchdogType;
            var paramIndex = (int) watchdogType;
            var optionIndex = (int) watchdogType;

            // Gprs defaults to 90000 and the other listed types to 60000. Any type not listed,
            // including Unknown, leaves DefaultTimeout at 0.
            switch (watchdogType)
            {
                case WatchdogType.Gsm:
                    DefaultTimeout = 60000;
                    break;
                case WatchdogType.Gprs:
                    DefaultTimeout = 90000;
                    break;
                case WatchdogType.Ethernet:
                    DefaultTimeout = 60000;
                    break;
                case WatchdogType.Wifi:
                    DefaultTimeout = 60000;
                    break;
            }

            // TTimeoutParam and TOptionsParam must have public constructors that take an int, or
            // Activator throws.
            Timeout = (TTimeoutParam) Activator.CreateInstance(typeof(TTimeoutParam), paramIndex);

            Options = (TOptionsParam) Activator.CreateInstance(typeof(TOptionsParam), optionIndex);

            if (this.WatchdogType != WatchdogType.Unknown)
            {
                Items.Add(Timeout);

                Items.Add(Options);
            }
        }

        public WatchdogSettingsParam(WatchdogType watchdogType, WatchdogOptionsParam options)
            : this(watchdogType)
        {
            // Replaces the options made by the chained constructor, so Items holds the supplied
            // instance instead of the default one.
            if (this.WatchdogType != WatchdogType.Unknown)
            {
                Items.Remove(Options);

                Options = options;

                Items.Add(Options);
            }
        }
    }
}
