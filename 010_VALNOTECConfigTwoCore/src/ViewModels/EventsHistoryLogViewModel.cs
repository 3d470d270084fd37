/*
 * Gives the log view bindable access to the parent history view model's filter text,
 * extra-filtering flag and progress. Each property reads and writes through to
 * EventsHistoryViewModel and then raises its own change notification, so the parent must be
 * assigned before bindings read them.
 */
using MvvmCross.Plugin.Messenger;

using BrabeTia.MvvmApp.Commands;
using BrabeTia.MvvmApp.ViewModels;

using GaltaLio.Domain.Monitor;
using GaltaLio.Resources;

using VALNOTEC.Config.Two.Core.Messages;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
	/// <summary>
	/// Events history log view model.
	/// </summary>
	public class EventsHistoryLogViewModel : BaseViewModel, IEventsHistoryLogViewModel
	{
		#region Fields

		EventsHistoryViewModelBase _parent;

		#endregion Fields

		#region Constants & Events

		#endregion Constants & Events

		#region Bindable

		public EventsHistoryViewModelBase EventsHistoryViewModel {
			get => _parent;
			set => SetProperty (ref _parent, value);
		}

		public string FilterText {
			get => EventsHistoryViewModel.FilterText;
			set {
				EventsHistoryViewModel.FilterText = value;
				RaisePropertyChanged (nameof (FilterText));
			}
		}

		public bool IsExtraFiltering {
			get => EventsHistoryViewModel.IsExtraFiltering;
			set {
				EventsHistoryViewModel.IsExtraFiltering = value;
				RaisePropertyChanged (nameof (IsExtraFiltering));
			}
		}

		public int ProgressPercent {
			get => EventsHistoryViewModel.ProgressPercent;
			set {
				EventsHistoryViewModel.ProgressPercent = value;
				RaisePropertyChanged (nameof (ProgressPercent));
			}
		}

		#endregion Bindable

		#region Commands

		/// <summary>
		/// The parent clears the text, and the notification is raised here so bindings on this view
		/// model see the cleared value.
		/// </summary>
		public void ClearFilterTextCommand()
		{
			EventsHistoryViewModel.ClearFilterTextCommand();
			RaisePropertyChanged (nameof (FilterText));
		}
		#endregion Commands

		#region Methods

		#endregion Methods
	}
}
