/*
 * Wraps a scene in SmartHomeSceneObservable with no further defaults, unlike SmartHomeRuleFactory.
 */
using GaltaLio.Tcl.Domain.Scenes;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;

namespace VALNOTEC.Config.Two.Core.ObservableDevice
{
    public static class SmartHomeSceneFactory
    {
        public static SmartHomeSceneObservable Get(ITclScene scene)
        {
            return new SmartHomeSceneObservable(scene);
        }
    }
}
