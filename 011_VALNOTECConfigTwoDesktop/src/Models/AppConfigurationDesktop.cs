/*
 * Extends the shared base configuration with three connection lists, plus width, height, left, top
 * and maximized values for the main, monitor and history windows.
 */
using VALNOTEC.Config.Two.Core.Models;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Desktop.Models
{
    public class AppConfigurationDesktop : AppConfigurationBase
    {
        /// <summary>
        /// The constructor starts all three lists empty, so a fresh instance can be enumerated or
        /// added to without a null check unless a setter replaces a list.
        /// </summary>
        public ICollection<SpProgConnection> SpProgConnections { get; set; }

        public ICollection<GdProgConnection> GdProgConnections { get; set; }

        public ICollection<MiniProgConnection> MiniProgConnections { get; set; }

        /// <summary>
        /// The main window's bounds are plain doubles that the class neither checks nor limits.
        /// </summary>
        public double WindowWidth { get; set; }

        public double WindowHeight { get; set; }

        public double WindowLeft { get; set; }

        public double WindowTop { get; set; }

        public bool WindowMaximized { get; set; }

        public string SkipVersion { get; set; }

        public double MonitorWindowWidth { get; set; }

        public double MonitorWindowHeight { get; set; }

        public double MonitorWindowLeft { get; set; }

        public double MonitorWindowTop { get; set; }

        public bool MonitorWindowMaximized { get; set; }

        /// <summary>
        /// These are splitter sizes for the monitor window, kept next to its bounds and maximized
        /// flag.
        /// </summary>
        public double MonitorSplitterColumnsWidth { get; set; }

        public double MonitorSplitterRowsHeight { get; set; }

        public double HistoryWindowWidth { get; set; }

        public double HistoryWindowHeight { get; set; }

        public double HistoryWindowLeft { get; set; }

        public double HistoryWindowTop { get; set; }

        public bool HistoryWindowMaximized { get; set; }

        public AppConfigurationDesktop()
        {
            SpProgConnections = new List<SpProgConnection>();
            GdProgConnections = new List<GdProgConnection>();
            MiniProgConnections = new List<MiniProgConnection>();
        }
    }
}
