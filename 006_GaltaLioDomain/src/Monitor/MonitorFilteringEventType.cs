/*
 * One selectable event class in the monitor filter, together with its icon and color.
 */
using GaltaLio.Utils;
using System;

namespace GaltaLio.Domain.Monitor
{
    public class MonitorFilteringEventType
    {
        private bool _isSelected;
        public Action FilteringChanged { get; set; }

        public bool IsSelected
        {
            get => _isSelected;
            // Every assignment fires FilteringChanged, even when the value does not change; a null
            // callback is skipped.
            set
            {
                _isSelected = value;
                FilteringChanged?.Invoke();
            }
        }

        public MonitorEventClass EventClass { get; set; }
        public string ImageResourceName { get; set; }
        public string ImageColor { get; set; }
    }
}
