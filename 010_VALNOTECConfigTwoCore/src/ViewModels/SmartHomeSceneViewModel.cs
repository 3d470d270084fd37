/*
 * Edits one smart home scene: its name, through a single text item in the Details group, and its
 * list of actions, each wrapping a TclAction with the smart device it targets. Initialize binds a
 * SmartHomeSceneObservable. The Scene it sets is the object the name item writes into and Title
 * reads, so Scene must be set before either is used. Actions are added, edited and removed by
 * navigating to dialog view models, and every change to the Actions collection raises a property
 * change for Actions. RunSceneCommand and UpdateContext turn the current name and actions into
 * device data.
 */
using BrabeTia.MvvmApp.Models;
using BrabeTia.MvvmApp.Models.ListModels;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Domain;
using GaltaLio.Domain.Action.ActionBase;
using GaltaLio.Domain.Action.ActionBase.Types;
using GaltaLio.Domain.Device;
using GaltaLio.Domain.Factories;
using GaltaLio.Domain.SmartDevices;
using VALNOTEC.Config.Two.Core.Messages;
using VALNOTEC.Config.Two.Core.Messages.RemoveMessages;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross;
using MvvmCross.ViewModels;
using GaltaLio.Resources;
using System.Linq;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System;
using System.Threading.Tasks;
using BrabeTia.MvvmApp.Utils;
using BrabeTia.MvvmApp.Messages;
using GaltaLio.Factories;
using GaltaLio.Services;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Actions.Types;
using GaltaLio.Tcl.Domain.Scenes;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
	public class SmartHomeSceneViewModel : BaseViewModel, ISmartHomeActionsHolder, ISearchViewModel, IContextUpdater
	{
		#region variables

		GroupListItemModel _generalOptionsGroup;

		ObservableCollection<SmartHomeActionObservable> _actions;

		/// <summary>
		/// The only item in GeneralOptionsGroup; its ChangeStateAction, set in AddActions, copies
		/// the typed value into Scene.Name.
		/// </summary>
		private readonly TextListItemModel _name;

        private SmartHomeSceneObservable _scene;

        private readonly IConnectionService _connectionService;
        private readonly ISmartHomeService _smartHomeService;
        private readonly IDataContext _context;

        #endregion

        #region properties

        #region Binding

        public GroupListItemModel GeneralOptionsGroup
		{
			get { return _generalOptionsGroup; }
			set { SetProperty(ref _generalOptionsGroup, value); }
		}

		public ObservableCollection<SmartHomeActionObservable> Actions
        {
            get { return _actions; }
            set { SetProperty(ref _actions, value); }
        }

		public SmartHomeSceneObservable Scene
        {
            get { return _scene; }
            set { SetProperty(ref _scene, value); }
        }
		
		#endregion
		#region Update UI

		public override string Title => Scene.Name;

		#endregion
		#endregion

		public SmartHomeSceneViewModel(IConnectionService connectionService,
										ISmartHomeService smartHomeService,
                                        IDataContext context)
		{
			#region variables

			// Both items are created before InitializeGroups runs, because it reads
			// GeneralOptionsGroup and _name.
			_generalOptionsGroup = new GroupListItemModel()
			{
				Text = Resource.Details
			};

			_name = new TextListItemModel(31)
			{
				Text = Resource.Name
			};

			#endregion

            _connectionService = connectionService;
            _smartHomeService = smartHomeService;
            _context = context;

			// InitializeCollections must run before Initialize below, which adds to Actions.
			InitializeGroups();
			InitializeCollections();
			AddActions();

            // An empty scene is bound here so that Scene and Title can be read before a caller
            // binds a real scene with Initialize.
            Scene = new SmartHomeSceneObservable();
            Initialize(Scene);
		}

		#region initialize

		private void InitializeCollections()
		{
			Actions = new ObservableCollection<SmartHomeActionObservable>();
			// Forwards each add, remove or replace as a change of the Actions property, so
			// listeners of the property also see item changes.
			Actions.CollectionChanged += (s, e) =>
			{
				RaisePropertyChanged(() => Actions);
			};
        }

		#endregion

		#region public methods

		public void Remove()
		{
			// The callback closes this view. SmartHomeScenesViewModel.RemoveScene invokes it only
			// after the user confirms and the scene is removed.
			_messenger.Publish(new RemoveSmartHomeSceneMessage(this, async () =>
			{
				await CloseCommand();
			}));
		}

        public void Search(BaseViewModel sender, SearchMessage message, SearchedElementsGroup searchedElementGroup)
        {
			SearchAssistant.AddGroup(sender, _generalOptionsGroup, searchedElementGroup, 
				message.SearchText, Title, this);

			foreach(SmartHomeActionObservable action in Actions)
			{
				// Falls back to DisplayName when Name is null or empty. With no SmartDevice, both
				// sides are null.
				string deviceName = string.IsNullOrEmpty(action.SmartDevice?.Name) ? action.SmartDevice?.DisplayName : action.SmartDevice.Name;
				// The label reads, for example, "Actions [Lamp]", or "Actions []" when no device
				// name was found.
				SearchAssistant.AddSearchElement(sender, $"{Resource.Actions} [{deviceName}]", action.Action.GetActionText(), searchedElementGroup,
					 message.SearchText, Scene.Name, this, action);
			}
		}

		#endregion

		#region private methods

		private void AddActions()
        {

            // The lambda reads Scene when it runs, so after Initialize swaps the scene, edits go
            // to the new one.
            _name.ChangeStateAction = () =>
            {
                Scene.Name = _name.Value;
            };
        }

		private void InitializeGroups()
		{
			GeneralOptionsGroup.Items = new List<ListItemModel>()
			{
				_name
			};
		}

		/// <summary>
		/// Binds scene and wraps each of its TclActions in a SmartHomeActionObservable, named by
		/// the smart home service's action text.
		/// </summary>
		public void Initialize(SmartHomeSceneObservable scene)
		{
			Scene = scene;

			// Both the value and the hint start as the current scene name.
			_name.Value = scene.Name;
			_name.Hint = scene.Name;

			foreach (TclAction action in scene.Actions)
			{
				var viewModel = new SmartHomeActionObservable()
				{
					Name = _smartHomeService.GetActionText(action),
                    Action = action
				};

                if (action is TclActionZWave actionZWave)
				{
					// A null CpxObservableDevice or no device with the same Node leaves
					// SmartDevice null. SingleOrDefault throws if two devices share the Node.
					viewModel.SmartDevice = _context.CpxObservableDevice?.SmartDevices.SingleOrDefault(e => e.Node == actionZWave.Node);

					if (viewModel.SmartDevice == null)
					{
						// Records the scene as referring to a node with no matching device. The
						// action is still kept in the list.
						SmartHomeHelper.AddSceneMissingDevice(scene, actionZWave.Node);
					}
				}

				// Entries are appended; Actions is not cleared first.
				Actions.Add(viewModel);
			}
		}
        #endregion

        #region commands

        public async void AddActionCommand()
		{
            // Stays true unless some device of _context.ObservableDevice has at least one
            // parameter or advanced option to act on.
            bool noValidDevicesChecker = true;

			foreach(ISmartDevice device in _context.ObservableDevice.SmartDevices)
			{
				var smartDeviceViewModel = SmartHomeObservableFactory.GetViewModelFromObservableDevice(device as SmartDeviceObservable);

				if (smartDeviceViewModel.ParametersGroup.Items.Count + smartDeviceViewModel.AdvancedOptionsGroup.Items.Count > 0)
				{
					noValidDevicesChecker = false;

					break;
				}
			}

			if (noValidDevicesChecker)
			{
				_messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.AlertMessage(Resource.NoValidSmartDevices)));
				return;
			}

			var viewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeAddActionViewModel>();

			// Passes this as the ISmartHomeActionsHolder and waits for the action built in the add
			// flow. A null result adds nothing.
			var result = await _navigationService.Navigate<ISmartHomeActionsHolder, SmartHomeActionObservable>(viewModel, this);

			if (result != null)
			{
				Actions.Add(result);
			}
		}

		public async void RemoveActionsCommand(object elements)
		{
			// elements must enumerate SmartHomeActionObservable items only, or Cast throws.
			SmartHomeActionObservable[] modelsCollection = ((System.Collections.IEnumerable)elements).Cast<SmartHomeActionObservable>().ToArray();

			if (modelsCollection.Length == 0)
			{
				return;
			}

			RemoveItemsDialogViewModel removeItemsDialogViewModel =
				Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();

			// One confirmation covers all selected items; for three items the dialog receives 3.
			var response = await _navigationService.Navigate<int, bool>(removeItemsDialogViewModel, modelsCollection.Length);

			if (response == false)
			{
				return;
			}

			foreach (var model in modelsCollection)
			{
				// Each removal skips its own dialog, since the batch was confirmed above.
				await RemoveAction(model, showRemoveDialog: false);
			}
		}

		/// <summary>
		/// Returns false only when the single-item dialog is declined; otherwise removes the item
		/// and returns true.
		/// </summary>
		async Task<bool> RemoveAction(SmartHomeActionObservable smartHomeSceneAction, bool showRemoveDialog = true)
		{
			if (showRemoveDialog)
			{
				RemoveItemsDialogViewModel removeItemsDialogViewModel =
					Mvx.IoCProvider.IoCConstruct<RemoveItemsDialogViewModel>();

				var response = await _navigationService.Navigate<int, bool>(removeItemsDialogViewModel, 1);

				if (response == false)
				{
					return false;
				}
			}
			
			Actions.Remove(smartHomeSceneAction);

			return true;
		}

		public async void EditActionCommand(object elements)
		{
			var selectedElements = ((System.Collections.IEnumerable)elements).Cast<SmartHomeActionObservable>().ToArray();

			if (selectedElements.Length == 0)
			{
				return;
			}
			
			// Only the first selected action is edited, even when several are selected.
			SmartHomeActionObservable element = selectedElements.First();

			var viewModel = SmartHomeObservableFactory.GetViewModelFromObservableDevice(element.SmartDevice as SmartDeviceObservable);
			var actionViewModel = Mvx.IoCProvider.IoCConstruct<SmartHomeAddActionSelectPropertiesViewModel>();

            actionViewModel.Initialize(element, false);

			SmartHomeActionObservable result =
				await _navigationService.Navigate<SmartDeviceViewModel, SmartHomeActionObservable>(actionViewModel, viewModel);

			if (result != null)
            {
                // element must still be in Actions, or the indexer throws for index -1. Writing at
                // the same index keeps the list order.
                var index = Actions.IndexOf(element);
                Actions[index] = result;
            }
		}

		public async void RunSceneCommand()
		{
			// Holds the scene name, then a deferred Select over Actions. The projection is
			// evaluated when the dialog enumerates it.
			var sceneData = new List<object>()
			{
				Scene.Name,
				Actions.Select(a => a.Action)
			};

			var writeConfigurationDialogViewModel = Mvx.IoCProvider.IoCConstruct<WriteConfigurationDialogViewModel>();

			writeConfigurationDialogViewModel.SmartSceneData = sceneData;

			var connectResult = await writeConfigurationDialogViewModel.StartWriteSmartSceneCommand();

			// Only success produces a message here; a failed write shows nothing from this method.
			if (connectResult)
			{
				_messenger.Publish(new SnackBarMessage(this, SnackBarMessageFactory.CorrectMessage(Resource.SceneRunSuccess)));
			}
		}
        #endregion
        public void UpdateContext(IDevice device, bool validates = true)
        {
			// Devices other than ICpxDevice are ignored.
			if (!(device is GaltaLio.Domain.Device.CpxDevice.ICpxDevice cpxDevice))
			{
				return;
			}

			var scene = new TclScene()
			{
				Name = Scene.Name,
				Actions = Actions.Select(a => a.Action)
			};

			// The same TclScene goes both to the observable configuration (wrapped) and to the
			// device's own configuration.
			_context.CpxObservableDevice.SmartHomeConfiguration.Scenes.Add(new SmartHomeSceneObservable(scene));
            cpxDevice.SmartHomeConfiguration.Scenes.Add(scene);
        }
    }
}
