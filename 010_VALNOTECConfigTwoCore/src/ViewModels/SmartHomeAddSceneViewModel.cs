/*
 * A dialog that offers every scene from the device configuration as a checkbox and pre-ticks those
 * passed in by the caller. On save it returns the ticked wrappers.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using BrabeTia.MvvmApp.Models.ListModels.Wrappers;
using BrabeTia.MvvmApp.ViewModels;
using GaltaLio.DataContext;
using GaltaLio.Resources;
using GaltaLio.Tcl.Domain.Scenes;

namespace VALNOTEC.Config.Two.Core.ViewModels
{
    public class SmartHomeAddSceneViewModel : BaseDialogViewModel<ObservableCollection<ITclScene>, ICollection<CheckableObjectWrapper>>
    {
        #region Backing Fields

        private ICollection<CheckableObjectWrapper> _scenes;

        #endregion

        #region Properties

        public override string Title => Resource.Scenes;

        public ICollection<CheckableObjectWrapper> Scenes
        {
            get => _scenes;
            set => SetProperty(ref _scenes, value);
        }

        #endregion

        #region Constructors

        public SmartHomeAddSceneViewModel(IDataContext context)
        {
            _context = context;
            Scenes = new ObservableCollection<CheckableObjectWrapper>();
        }

        #endregion

        #region Services

        private readonly IDataContext _context;

        #endregion

        #region Initialize

        public override void Prepare(ObservableCollection<ITclScene> selectedScenes)
        {
            // Prepare appends to Scenes, so each call adds another wrapper for every configured
            // scene.
            foreach (var scene in _context.CpxObservableDevice.SmartHomeConfiguration.Scenes)
            {
                var tclScene = new CheckableObjectWrapper(scene);
                Scenes.Add(tclScene);
            }

            foreach (var scene in selectedScenes)
            {
                // Scenes are matched by Equals on the wrapped content. Passed-in scenes that are
                // absent from the configuration are ignored.
                var tclScene = Scenes.FirstOrDefault(e => e.Content.Equals(scene));
                if (tclScene != null)
                {
                    tclScene.IsSelected = true;
                }
            }

            // Notifies once after both loops, so the view refreshes with the ticks already
            // applied.
            RaisePropertyChanged(() => Scenes);
        }

        #endregion

        #region Commands

        public async void SaveCommand()
        {
            // The result holds the wrappers rather than the scenes, and it is empty when nothing
            // is ticked.
            var selected = Scenes.Where(e => e.IsSelected).ToList();
            await CloseCommand(selected);
        }

        #endregion
    }
}
