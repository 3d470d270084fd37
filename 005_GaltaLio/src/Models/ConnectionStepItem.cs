/*
 * Ties a connection step to a device-based visibility test that starts out null.
 */
namespace GaltaLio.Models
{
    using System;

    using GaltaLio.Domain.Device;
    using GaltaLio.Utils;

    public class ConnectionStepItem
    {
        public Func<IDevice, bool> _visible;

        public ConnectionStepItem(UniversalValue step)
        {
            this.Step = step;
            this._visible = null;
        }

        public UniversalValue Step { get; set; }

        /// <summary>
        /// Reads and writes the public _visible field, so both names share one value.
        /// </summary>
        public Func<IDevice, bool> Visible
        {
            get
            {
                return this._visible;
            }

            set
            {
                this._visible = value;
            }
        }
    }
}
