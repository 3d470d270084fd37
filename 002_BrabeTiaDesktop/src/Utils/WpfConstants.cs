/*
 * Static layout values for list items, plus the operation names combined with the monitor signal
 * modifier to form a runtime signal-conversion key.
 */
using GaltaLio.Domain.Monitor.MonitorEvents;
using System.Windows;

namespace BrabeTia.Desktop.Utils
{
    public static class WpfConstants
    {
        /// <summary>
        /// Thickness order is left, top, right, bottom, so every padding here keeps 16 on both
        /// sides and varies only top and bottom.
        /// </summary>
        public static Thickness ListItemPaddingSmartInfo { get; } = new Thickness(16, 1, 16, 1);
        public static Thickness ListItemPadding { get; } = new Thickness(16, 0, 16, 0);
        public static Thickness ListItemPaddingHeader { get; } = new Thickness(16, 12, 16, 0);
        public static Thickness ListItemPaddingText { get; } = new Thickness(16, 0, 16, 12);

        public static Thickness ListItemPaddingUpDown { get; } = new Thickness(16, 12, 16, 12);
        /// <summary>
        /// Indents the nested list view by 16 on the left only.
        /// </summary>
        public static Thickness ListItemListViewMargin { get; } = new Thickness(16, 0, 0, 0);

        /// <summary>
        /// Minimum list item height, in WPF device-independent units.
        /// </summary>
        public static double ListItemMinHeight { get; } = 40;

        /// <summary>
        /// Signal operation multiply
        /// </summary>
        public static string ConversionOperationMultiply { get; } = "multiply";

        /// <summary>
        /// Signal operation divide
        /// </summary>
        public static string ConversionOperationDivide { get; } = "divide";

        /// <summary>
        /// Signal name for signal that will be converted on runtime using converter
        /// </summary>
        public static string HistoryChartSignalConversion { get; } 
            = $"{MonitorEventBase.SignalModifier}|{ConversionOperationDivide}";
    }
}
