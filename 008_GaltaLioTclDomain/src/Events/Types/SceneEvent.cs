/*
 * Scene event whose Name comes from its Type and whose Detail is its SceneName, so both are views
 * of SceneName and Type.
 */
using System;
using GaltaLio.Utils;
using Newtonsoft.Json;

namespace GaltaLio.Tcl.Domain.Events.Types
{
    public class SceneEvent : TclEvent, ITclSceneEvent
    {
        public override TclEventSource Source => TclEventSource.SCENE;

        /// <summary>
        /// Only the getter is overridden, so assigning Name reaches the base setter while reads
        /// still return Type's description.
        /// </summary>
        public override string Name => Type.EnumDescriptionToString();
        public override string Detail { get => SceneName; set => SceneName = value; }

        public string SceneName { get; set; }
        public SceneEventType Type { get; set; }

        public override bool Equals(object obj)
        {
            if (!(obj is SceneEvent otherData)) return false; 

            return Equals(otherData);
        }

        public bool Equals(SceneEvent other)
        {
            if (other == null)
            {
                return false;
            }

            // Source is not compared because Equals(object) already requires a SceneEvent. Detail
            // reads SceneName, so the second and third tests agree.
            return String.Equals(other.Name, Name, StringComparison.Ordinal) &
                   String.Equals(other.SceneName, SceneName, StringComparison.Ordinal) &
                   String.Equals(other.Detail, Detail, StringComparison.Ordinal);
        }

        public override object Clone()
        {
            // The clone's Name is still derived from the copied Type, not from the Name
            // assignment.
            return new SceneEvent()
            {
                Name = this.Name.StringClone(),
                Detail = this.Detail.StringClone(),
                SceneName = this.SceneName.StringClone(),
                Type = this.Type
            };
        }
    }
}
