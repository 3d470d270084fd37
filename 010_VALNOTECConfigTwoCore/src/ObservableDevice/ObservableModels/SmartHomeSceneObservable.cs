/*
 * Bindable smart-home scene made of a name and a list of actions. Equality compares names
 * ordinally and compares action lists with DifferenceWith. Clone builds an independent copy that
 * duplicates the name and clones every action.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Scenes;
using GaltaLio.Utils;

using VALNOTEC.Config.Two.Core.Models;

using MvvmCross.ViewModels;

using GaltaLio.Resources;

namespace VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels
{
    public class SmartHomeSceneObservable : MvxNotifyPropertyChanged, IListItem, ITclScene, ICloneable, IEquatable<ITclScene>
    {
        #region Backing Data

        private string _name;
        private IEnumerable<TclAction> _actions;

        #endregion // Backing Data

        #region Properties

        /// <summary>
        /// An empty or null stored name reads back as the localized "new scene" text, so the getter
        /// never returns an empty string.
        /// </summary>
        public string Name
        {
            get { return string.IsNullOrEmpty(_name) ? Resource.NewScene : _name; }
            set { SetProperty(ref _name, value); }
        }

        public IEnumerable<TclAction> Actions
        {
            get { return _actions; }
            set { SetProperty(ref _actions, value); }
        }

        public string IconResourceName => "MovieOpenOutline";

        #endregion // Properties

        public SmartHomeSceneObservable()
        {
            Name = Resource.NewScene;
            Actions = new ObservableCollection<TclAction>();
        }

        /// <summary>
        /// Takes the scene's Actions reference as is, so the source and this observable share the
        /// same action collection.
        /// </summary>
        public SmartHomeSceneObservable(ITclScene scene)
        {
            Actions = scene.Actions;
            Name = scene.Name;
        }

        public override bool Equals(object obj)
        {
            // Only another ITclScene can be equal; anything else, including null, is not.
            if (!(obj is ITclScene scene))
            {
                return false;
            }

            return Equals(scene);
        }

        public bool Equals(ITclScene other)
        {
            if (other == null)
            {
                return false;
            }

            // Equal when the names match ordinally and DifferenceWith finds no action of the other
            // scene missing from this one. Name uses the getter, so an unnamed scene compares as
            // the "new scene" text.
            return string.Equals(other.Name, Name, StringComparison.Ordinal) & !other.Actions.DifferenceWith(Actions).Any();
        }

        public object Clone()
        {
            // Each action is cloned into a new List, so edits to the copy's actions do not reach
            // the original.
            return new SmartHomeSceneObservable()
            {
                Name = Name.StringClone(),
                Actions = Actions.Select(e => e.Clone() as TclAction).ToList()
            };

        }
    }
}
