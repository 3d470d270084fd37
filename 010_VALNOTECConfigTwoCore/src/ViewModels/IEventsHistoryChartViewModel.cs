using System;
using System.Collections.Generic;
using GaltaLio.Domain.Monitor;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    /// <summary>
    /// The chart part of the events history page.
    /// </summary>
    public interface IEventsHistoryChartViewModel
    {
        EventsHistoryViewModelBase EventsHistoryViewModel { get; set; }

        event Action<OxyPlot.Axes.Axis> AxisMaxZoomed;

        void ReloadTheme();

        void UpdateDataPlot(IEnumerable<LogEvent> events, bool resetView = false);

        void ChartOperation(ChartOperations operation);
    }
}
