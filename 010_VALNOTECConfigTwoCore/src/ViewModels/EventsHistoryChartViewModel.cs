/*
 * Draws event signal strength over time as an OxyPlot stair-step chart, with a date-time X axis
 * and a percentage Y axis. LoadDataPlot has to run first: it builds the model, axes and series,
 * hooks zoom tracking, applies theme colours and sets default axis limits. UpdateDataPlot,
 * ChartOperation and ReloadTheme find the axes by key strings and the series by position, and
 * return early once UnloadDataPlot has dropped the model. ChartDataChanged fires after each data
 * refresh, and AxisMaxZoomed fires on a near-zero zoom change. The visibility and extra-filtering
 * state is read from the parent history view model.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using MvvmCross.Plugin.Messenger;

using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Legends;
using OxyPlot.Series;

using BrabeTia.MvvmApp.Services;
using BrabeTia.MvvmApp.ViewModels;

using GaltaLio.Domain.Model;
using GaltaLio.Domain.Monitor;
using GaltaLio.Domain.Monitor.MonitorEvents;
using GaltaLio.Domain.Model.Specific;
using GaltaLio.Services;
using GaltaLio.Resources;

using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.Messages;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
	/// <summary>
	/// Events history chart view model.
	/// </summary>
	public class EventsHistoryChartViewModel : BaseViewModel, IEventsHistoryChartViewModel
	{
		#region Fields

		PlotModel _dataPlotModel;
		EventsHistoryViewModelBase _parent;

		#endregion Fields

		#region Constants & Events

		/// <summary>
		/// Minutes of padding added before the first event and after the last one when the X axis
		/// limits are set, both for data and for the empty-chart defaults.
		/// </summary>
		public readonly int DateTimeAxisViewEdgePan = 15;

		public bool IsChartVisible => EventsHistoryViewModel != null && EventsHistoryViewModel.IsChartVisible;

		public event Action ChartDataChanged;
		public event Action<OxyPlot.Axes.Axis> AxisMaxZoomed;

		#endregion Constants & Events

		#region Bindable

		public PlotModel DataPlotModel {
			get => _dataPlotModel;
			set => SetProperty (ref _dataPlotModel, value);
		}

		public EventsHistoryViewModelBase EventsHistoryViewModel {
			get => _parent;
			set => SetProperty (ref _parent, value);
		}

		/// <summary>
		/// Reads and writes through to the parent, so EventsHistoryViewModel must be assigned
		/// first; the notification is raised here so bindings on this view model update too.
		/// </summary>
		public bool IsExtraFiltering {
			get => EventsHistoryViewModel.IsExtraFiltering;
			set {
				EventsHistoryViewModel.IsExtraFiltering = value;
				RaisePropertyChanged (nameof (IsExtraFiltering));
			}
		}

		#endregion Bindable

		#region Properties

		/// <summary>
		/// Axes are looked up by the Key values set in LoadDataPlot, and these return null while no
		/// model is loaded.
		/// </summary>
		public Axis AxisY_Signal => DataPlotModel?.GetAxisOrDefault ("AxisY_Signal", null);
		public Axis AxisX_DateTime => DataPlotModel?.GetAxisOrDefault ("AxisX_DateTime", null);
		/// <summary>
		/// The first series is the StairStepSeries added by LoadDataPlot.
		/// </summary>
		public DataPointSeries Series_Signal => DataPlotModel?.Series.FirstOrDefault () as DataPointSeries;

		#endregion Properties

		#region Methods

		/// <summary>
		/// Replaces the series points with one point per event, converting time to an axis double
		/// and signal to a percentage, then recomputes the axis limits from the data. With no
		/// events, the default limits are restored instead.
		/// </summary>
		public void UpdateDataPlot (IEnumerable<LogEvent> events, bool resetView = false)
		{
			if (DataPlotModel == null || AxisX_DateTime == null || AxisY_Signal == null)
				return;

			// The plot's SyncRoot is held so rendering does not read the point list while it is
			// being cleared and refilled.
			lock (DataPlotModel.SyncRoot) {
				// This is a deferred query, so the sort runs again each time it is used by Any,
				// AddRange, Min and Max below.
				var eventValues = events.Select (e => e.OriginalEvent).OrderBy (e => e.DateTime);

				IEnumerable<DataPoint> data = 
					eventValues.Select (e => 
						new DataPoint (
							DateTimeAxis.ToDouble (e.DateTime), 
							MonitorEventBase.SignalToPercentage (e.Signal)));

				DataPointSeries series = Series_Signal;

				series.Points.Clear();

				if (data.Any ()) {
					series.Points.AddRange (data);
					
					// Example: events from 10:00 to 12:00 give limits of 9:45 to 12:15. That
					// allows a widest view of 2.5 h and a narrowest view of 1.5 min, which is
					// 1/100 of that span.
					AxisX_DateTime.AbsoluteMinimum = DateTimeAxis.ToDouble (eventValues.Min (e => e.DateTime.AddMinutes (-DateTimeAxisViewEdgePan)));
					AxisX_DateTime.AbsoluteMaximum = DateTimeAxis.ToDouble (eventValues.Max (e => e.DateTime.AddMinutes (DateTimeAxisViewEdgePan)));
					AxisX_DateTime.MaximumRange = AxisX_DateTime.AbsoluteMaximum - AxisX_DateTime.AbsoluteMinimum;
					AxisX_DateTime.MinimumRange = (AxisX_DateTime.AbsoluteMaximum - AxisX_DateTime.AbsoluteMinimum) / 100;

					// With the 0–100 limits from ResetSignalAxis, this gives a widest range of 100
					// and a narrowest range of 1.
					AxisY_Signal.MaximumRange = Math.Max(AxisY_Signal.AbsoluteMaximum - AxisY_Signal.AbsoluteMinimum, 100);
					AxisY_Signal.MinimumRange = Math.Min(AxisY_Signal.AbsoluteMaximum - AxisY_Signal.AbsoluteMinimum, 1);
				} else {
					ResetSignalAxis();
				}

				if (resetView) {
					FitViewToData();
				}

				// True makes OxyPlot re-read the series data, which has just changed.
				DataPlotModel.InvalidatePlot (true);

				ChartDataChanged?.Invoke();
			}
		}

		/// <summary>
		/// Setting Minimum and Maximum to NaN drops any fixed view bounds, so ResetAllAxes returns
		/// each axis to its automatic range.
		/// </summary>
		void FitViewToData()
		{
			foreach (var axis in DataPlotModel.Axes) {
				axis.Maximum = axis.Minimum = double.NaN;
			}
			DataPlotModel.ResetAllAxes();
		}

		/// <summary>
		/// Routes the operation to the X or Y axis by its group; an operation in neither group, or
		/// a missing axis, changes nothing.
		/// </summary>
		public void ChartOperation(ChartOperations operation)
		{
			ChartOperations[] XAxisOperations = new ChartOperations[]
			{
				ChartOperations.MoveLeftMax, ChartOperations.MoveRightMax, 
				ChartOperations.MoveLeft, ChartOperations.MoveRight, 
				ChartOperations.ZoomInX, ChartOperations.ZoomOutX,
				ChartOperations.ResetX
			};
			ChartOperations[] YAxisOperations = new ChartOperations[]
			{
				ChartOperations.MoveUpMax, ChartOperations.MoveDownMax,
				ChartOperations.MoveUp, ChartOperations.MoveDown, 
				ChartOperations.ZoomInY, ChartOperations.ZoomOutY,
				ChartOperations.ResetY
			};

			Axis a = null;

			if (XAxisOperations.Contains(operation))
				a = AxisX_DateTime;
			else if (YAxisOperations.Contains(operation))
				a = AxisY_Signal;
			
			if (a == null)
				return;

			// Clears any fixed bounds so the pan or zoom below works from the axis's current
			// actual view.
			a.Maximum = a.Minimum = double.NaN;

			double v;
			double min, max;

			switch (operation) {
				case ChartOperations.MoveLeftMax:
				case ChartOperations.MoveDownMax:
					// Paired cases share a computation because one code serves the X axis and the
					// other the Y axis; Transform turns a data value into the screen offset that
					// Pan takes.
					v = a.Transform (a.Offset * 2);
					a.Pan (v);
					break;

				case ChartOperations.MoveRightMax:
				case ChartOperations.MoveUpMax:
					v = a.Transform (0);
					a.Pan (v);
					break;

				case ChartOperations.MoveLeft:
				case ChartOperations.MoveDown:
					v = a.Transform (a.ActualMinorStep + a.Offset);
					a.Pan (v);
					break;

				case ChartOperations.MoveRight:
				case ChartOperations.MoveUp:
					v = a.Transform (-a.ActualMinorStep + a.Offset);
					a.Pan (v);
					break;

				// Zoom applies to every axis, not only the selected one. Each end is pulled in by
				// one minor step, e.g. 0–100 with step 5 becomes 5–95.
				case ChartOperations.ZoomInX:
				case ChartOperations.ZoomInY:
					for(int i = 0; i < DataPlotModel.Axes.Count; i++) {
						a = DataPlotModel.Axes[i];
						min = a.ActualMinimum + a.ActualMinorStep;
						max = a.ActualMaximum - a.ActualMinorStep;

						a.Zoom(min, max);
					}
					break;

				// Widens each axis by one minor step per end, clamped to its absolute limits, so a
				// Y axis at 0–100 stays at 0–100.
				case ChartOperations.ZoomOutX:
				case ChartOperations.ZoomOutY:
					for(int i = 0; i < DataPlotModel.Axes.Count; i++) {
						a = DataPlotModel.Axes[i];
						min = a.ActualMinimum - a.ActualMinorStep;
						if (min < a.AbsoluteMinimum)
							min = a.AbsoluteMinimum;
						max = a.ActualMaximum + a.ActualMinorStep;
						if (max > a.AbsoluteMaximum)
							max = a.AbsoluteMaximum;
					
						a.Zoom(min, max);
					}
					break;

				case ChartOperations.ResetX:
				case ChartOperations.ResetY:
					a.Reset();
					break;
			}

			// False redraws without re-reading the data, since only the view changed.
			DataPlotModel.InvalidatePlot (false);
		}

		/// <summary>
		/// Defaults when there is no data: X spans from MonitorEventBase.BeginDate to now, padded
		/// by the edge pan on both sides, and Y spans 0–100 percent.
		/// </summary>
		void ResetSignalAxis ()
		{
			AxisX_DateTime.AbsoluteMinimum = DateTimeAxis.ToDouble (MonitorEventBase.BeginDate.AddMinutes (-(DateTimeAxisViewEdgePan)));
			AxisX_DateTime.AbsoluteMaximum = DateTimeAxis.ToDouble (DateTime.Now.AddMinutes (DateTimeAxisViewEdgePan));
			AxisY_Signal.AbsoluteMinimum = 0;
			AxisY_Signal.AbsoluteMaximum = 100;
		}

		/// <summary>
		/// Only zoom changes count here. AxisMaxZoomed is raised when the two ends moved by amounts
		/// differing by less than 0.0001, for example when neither end moved.
		/// </summary>
		void HistoryChart_AxisChanged (object sender, AxisChangedEventArgs e)
		{
			if (!(sender is Axis a) || e.ChangeType != AxisChangeTypes.Zoom)
				return;

			var delta = Math.Abs (e.DeltaMaximum - e.DeltaMinimum);

			if (delta == 0 || delta < 0.0001) {
				AxisMaxZoomed?.Invoke(a);
			}
		}

		/// <summary>
		/// Resolves the colour service from the MvvmCross container on each call. It indexes
		/// Series[0] as a StairStepSeries, so the series has to be added before this runs.
		/// </summary>
		public void ReloadTheme ()
		{
			if (DataPlotModel == null)
				return;

			var colorService = MvvmCross.Mvx.IoCProvider.Resolve<IColorService> ();
			var seriesColor = colorService.GetColor ("HistorySignalSeries");
			var textColor = colorService.GetColor ("HistoryBaseText");
			var gridMajorColor = colorService.GetColor ("HistoryGridlineMajor");
			var gridMinorColor = colorService.GetColor ("HistoryGridlineMinor");
			var axisColor = colorService.GetColor ("HistoryAxisMajor");

			DataPlotModel.TextColor = textColor.ToOxyColor ();
			DataPlotModel.TitleColor = textColor.ToOxyColor ();
			DataPlotModel.PlotAreaBorderColor = axisColor.ToOxyColor ();

			var seriesStairStep =  DataPlotModel.Series [0] as StairStepSeries;
			
			seriesStairStep.Color = seriesColor.ToOxyColor ();
			
			foreach (var a in DataPlotModel.Axes) {
				a.TicklineColor = axisColor.ToOxyColor ();
				a.AxislineColor = axisColor.ToOxyColor ();
				a.ExtraGridlineColor = axisColor.ToOxyColor ();
				a.MinorTicklineColor = axisColor.ToOxyColor ();
				a.MajorGridlineColor = gridMajorColor.ToOxyColor ();
				a.MinorGridlineColor = gridMinorColor.ToOxyColor ();
			}
			
			DataPlotModel.InvalidatePlot (false);
		}

		/// <summary>
		/// Replaces the model; SetProperty notifies bindings of the new instance.
		/// </summary>
		public void LoadDataPlot ()
		{
			DataPlotModel = new PlotModel {
				Title = Resource.ChartData_SignalStrength,
				EdgeRenderingMode = EdgeRenderingMode.PreferSpeed
			};

			// This Key has to match the string used by AxisX_DateTime.
			DataPlotModel.Axes.Add (new DateTimeAxis {
				Key = "AxisX_DateTime",
				
				Position = AxisPosition.Bottom,
				EdgeRenderingMode = EdgeRenderingMode.PreferSpeed,
				
				TitleFontWeight = 700,
				Title = Resource.ChartData_EventDateTime,
				StringFormat = "dd/MM/yyyy\nHH:mm:ss",
				
				AxisTitleDistance = 8,
				AxislineThickness = 2,
				
				TickStyle = TickStyle.Crossing,
				
				IsZoomEnabled = true,
				
				IntervalLength = 60,
				MajorGridlineStyle = LineStyle.Solid,
			});

			// This Key has to match the string used by AxisY_Signal.
			DataPlotModel.Axes.Add (new LinearAxis {
				Key = "AxisY_Signal",

				Position = AxisPosition.Left, 
				EdgeRenderingMode = EdgeRenderingMode.PreferSpeed,
				
				TitleFontWeight = 700,
				Title = Resource.ChartData_SignalStrength,
				Unit = "%",

				AxisTitleDistance = 10,
				AxislineThickness = 2,
				AxisDistance = 1,
				
				TickStyle = TickStyle.Crossing,
				
				IsZoomEnabled = true,
				
				IntervalLength = 40,
				MaximumRange = 100,
				MinimumRange = 1,
			});

			DataPlotModel.Series.Add (new StairStepSeries {
				TrackerKey = "Series_Signal",

				LineStyle = LineStyle.Solid,
				CanTrackerInterpolatePoints = false,
				LineJoin = OxyPlot.LineJoin.Round,
				MarkerType = OxyPlot.MarkerType.None
			});

			// Subscribes after both axes are added so each one reports zoom changes.
			foreach(var a in DataPlotModel.Axes)
				a.AxisChanged += HistoryChart_AxisChanged;

			// Called after the series is added because ReloadTheme reads Series[0].
			ReloadTheme(); // chart color
			ResetSignalAxis();
		}

		/// <summary>
		/// After this, the axis and series accessors return null, so the update and theme methods
		/// return early.
		/// </summary>
		public void UnloadDataPlot()
		{
			DataPlotModel = null;
		}

		#endregion Methods
	}
}
