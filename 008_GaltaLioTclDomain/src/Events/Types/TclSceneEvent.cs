/*
 * A scene-triggered event names its scene; Run is the only scene event type.
 */
using System.ComponentModel;
using GaltaLio.Tcl.Domain.Events;

namespace GaltaLio.Tcl.Domain.Events.Types
{
    public interface ITclSceneEvent
    {
        string SceneName { get; set; }

        SceneEventType Type { get; set; }
    }

    public enum SceneEventType
    {
        [Description("RUN")]
        Run
    }
}
