/*
 * Tracks smart-home scenes and rules that refer to Z-Wave nodes that no longer exist, and finds or
 * removes those references. Missing nodes are found either by comparing device lists by display
 * name or by comparing node numbers directly. The device overload reduces to the node overload.
 * The static registries are shared process-wide and nothing here clears them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Domain.SmartDevices;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Actions.Types;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Utils;
using VALNOTEC.Config.Two.Core.ObservableDevice;
using VALNOTEC.Config.Two.Core.ObservableDevice.ObservableModels;

namespace VALNOTEC.Config.Two.Core.Utils
{
    public static class SmartHomeHelper
    {
        /// <summary>
        /// Maps each scene to the nodes it is missing. The same node can be recorded more than
        /// once.
        /// </summary>
        public static Dictionary<SmartHomeSceneObservable, List<int>> ScenesWithMissingDevices { get; }
    = new Dictionary<SmartHomeSceneObservable, List<int>>();

        public static Dictionary<SmartHomeRuleObservable, List<int>> RulesWithMissingDevices { get; } 
    = new Dictionary<SmartHomeRuleObservable, List<int>>();

        /// <summary>
        /// One shared list instance returned to every caller.
        /// </summary>
        public static IList<ITclRule> EmptyRules { get; } = new List<ITclRule>();

        /// <summary>
        /// Appends to the rule's list, creating it on first use. Duplicate nodes are not filtered
        /// out.
        /// </summary>
        public static void AddRuleMissingDevice(SmartHomeRuleObservable rule, int deviceNode)
        {
            if (RulesWithMissingDevices.ContainsKey(rule))
            {
                RulesWithMissingDevices[rule].Add(deviceNode);
            }
            else
            {
                RulesWithMissingDevices.Add(rule, new List<int> { deviceNode });
            }
        }

        public static void AddSceneMissingDevice(SmartHomeSceneObservable scene, int deviceNode)
        {
            if (ScenesWithMissingDevices.ContainsKey(scene))
            {
                ScenesWithMissingDevices[scene].Add(deviceNode);
            }
            else
            {
                ScenesWithMissingDevices.Add(scene, new List<int> { deviceNode });
            }
        }

        /// <summary>
        /// An old device counts as missing when no new device has an equal DisplayName. Its nodes
        /// are then passed as old nodes with an empty new set, so every one of them is reported as
        /// missing.
        /// </summary>
        public static List<ITclRule> FindAllRulesWithMissingDevices(IEnumerable<ITclRule> allRules, IEnumerable<ISmartDevice> oldDevices, IEnumerable<ISmartDevice> newDevices, out IList<int> missingNodes)
        {
            allRules = allRules ?? new List<ITclRule>();
            oldDevices = oldDevices ?? new List<ISmartDevice>();
            newDevices = newDevices ?? new List<ISmartDevice>();

            var missingDevices = oldDevices.Where(od => !newDevices.Any(nd => nd.DisplayName.Equals(od.DisplayName)));
            var missingNodesFromDevices = missingDevices.Select(d => d.Node);
            
            return FindAllRulesWithMissingDevices(allRules, missingNodesFromDevices, Array.Empty<int>(), out missingNodes);
        }

        /// <summary>
        /// Null arguments are treated as empty. Except gives the distinct set difference, so old
        /// {3, 5, 5} against new {5} leaves {3}.
        /// </summary>
        public static List<ITclRule> FindAllRulesWithMissingDevices(IEnumerable<ITclRule> allRules, IEnumerable<int> oldNodes, IEnumerable<int> newNodes, out IList<int> missingNodes)
        {
            allRules = allRules ?? new List<ITclRule>();
            oldNodes = oldNodes ?? new List<int>();
            newNodes = newNodes ?? new List<int>();

            var missingNodesLocal = oldNodes.Except(newNodes);
            var rulesWithMissingNodes = allRules.Where(r =>
            {
                // A rule matches if any Z-Wave action targets a missing node, or any event's
                // Detail, read as an unsigned value and cast to int, equals one.
                var action = r.Actions.OfType<TclActionZWave>().Any(a => missingNodesLocal.Contains(a.Node));
                var events = r.Events.Any(e => missingNodesLocal.Contains((int)e.Detail.ToUInt()));

                return action || events;
            });

            // Both results are materialised here, so the caller gets fixed lists rather than
            // deferred queries.
            missingNodes = missingNodesLocal.ToList();
            return rulesWithMissingNodes.ToList();
        }

        /// <summary>
        /// Changes the given rule in place and returns that same instance. The new Actions and
        /// Events are deferred Except queries, which also drop duplicate entries when they are
        /// enumerated.
        /// </summary>
        public static ITclRule RemoveConnectedNodesFromRule(ITclRule rule, IEnumerable<int> nodesToRemove)
        {
            rule.Actions = rule.Actions.Except(rule.Actions.OfType<TclActionZWave>().Where(a => nodesToRemove.Contains(a.Node)));
            rule.Events = rule.Events.Except(rule.Events.Where(e => nodesToRemove.Contains((int)e.Detail.ToUInt())));

            return rule;
        }
    }
}
