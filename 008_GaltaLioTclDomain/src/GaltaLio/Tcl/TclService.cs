/*
 * Turns a smart-home configuration into flash sector images. Each rule becomes one MultiData
 * holding a binary options block with hashed events, a generated TCL script and the rule as JSON.
 * For a rule, an actions script is built first and multiswitch events are merged, then both feed a
 * script builder. CreateMultiData serializes the stored object, hashes each event and lays out
 * three parts whose descriptors point past the header.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using GaltaLio.Tcl.Builder;
using GaltaLio.Tcl.Domain.Actions.Types.ZWave;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Configuration;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Tcl.Domain.Events.Types.Zw;
using GaltaLio.Tcl.Domain.MultiData;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Tcl.Domain.Scenes;
using GaltaLio.Utils;

namespace GaltaLio.Tcl
{
    public class TclService : ITclService
    {
        /// <summary>
        /// Runs lazily as an iterator, so nothing is built until it is enumerated, and each
        /// enumeration starts again at sector 1. Rules get sector ids 1, 2, 3 in list order. Each
        /// sector's application data is a one-rule configuration stamped with CurrentVersion.
        /// </summary>
        public IEnumerable<MultiData> Convert(SmartHomeConfigurationInputModel inputModel)
        {
            byte currentSectorId = 1;
            foreach (var rule in inputModel.Configuration.Rules)
            {
                var ruleTcl = GetTcl(currentSectorId, rule);

                var sectorConfiguration = new SmartHomeConfiguration
                {
                    Version = SmartHomeConfiguration.CurrentVersion,
                    Rules = new List<ITclRule> { rule}
                };

                yield return CreateMultiData(currentSectorId, rule.Name, rule.Events, inputModel.HashFunction, sectorConfiguration, ruleTcl);
                currentSectorId++;
            }
        }

        /// <summary>
        /// Only the first scene (the scene to test) is converted, at sector 0, and the scene itself
        /// is serialized rather than a wrapping configuration. Returns null when there are no scenes.
        /// </summary>
        public MultiData ConvertTestConfiguration(SmartHomeConfigurationInputModel inputModel)
        {
            byte currentSectorId = 0;
            foreach (var scene in inputModel.Configuration.Scenes)
            {
                var sceneTcl = GetTcl(currentSectorId, scene);
                // The loop returns on its first pass. Null is passed as the events, so the event
                // table is empty.
                return CreateMultiData(currentSectorId, scene.Name, null, inputModel.HashFunction, scene, sceneTcl);
            }
            return null;
        }

        private string GetTcl(byte sectorId, ITclRule rule)
        {
            ITclBuilder builder = new TclBuilder(true, true);

            var actionsTclScripts = GetActions(sectorId, rule.Actions);
            // Multiswitch events that share a Detail are merged first; GetEvents allows at most
            // two per Detail.
            var events = GetEvents(rule.Events);

            return builder.ReactOnEvents(events, actionsTclScripts).Build("No events");
        }
        
        private string GetTcl(byte sectorId, ITclScene scene)
        {
            ITclBuilder builder = new TclBuilder(true, true);

            var actionsTclScript = GetActions(sectorId, scene.Actions);

            // A scene has no events, so only its actions script is wrapped under the scene name.
            return builder.AddScene(scene.Name, actionsTclScript).Build("No events");
        }
        
        /// <summary>
        /// Keeps every non-multiswitch event in input order, then appends the multiswitch events
        /// grouped by Detail in order of first appearance. For example, [cpx A, multiswitch M1 and
        /// M2 with Detail 5, M3 with Detail 7] gives [A, M1 merged with M2, M3]. The input is
        /// enumerated twice, so it must yield the same items each time.
        /// </summary>
        private IEnumerable<TclEvent> GetEvents(IEnumerable<TclEvent> events)
        {
            // Events other than Multiswitch events are just added to the list
            var result = events.Where(e => !(e is MultiswitchEvent)).ToList();

            // The rest of the events are grouped by Detail and goes into processing
            foreach (var group in events.OfType<MultiswitchEvent>().GroupBy(e => e.Detail))
            {
                // If there's only one event in group - add it to list
                if (group.Count() == 1)
                {
                    result.Add(group.First());
                    continue;
                }

                // if there's two events in group - one for "false" event and the other for a "press" event, they are merged and added
                if (group.Count() == 2)
                {
                    var mergedEvent = group.First().MergeWith(group.Last());
                    result.Add(mergedEvent);
                    continue;
                }

                // Three or more multiswitch events on one Detail stop conversion with an
                // ArgumentException. Inside Convert this surfaces only when that rule is
                // enumerated.
                throw new ArgumentException();
            }

            return result;
        }

        /// <summary>
        /// Collects the commands of all actions into one script, ended by Build with the sector id,
        /// for example "3 done" for sector 3. Null actions and action types matched by no case add
        /// nothing.
        /// </summary>
        private string GetActions(byte sectorId, IEnumerable<TclAction> actions)
        {
            var builder = new TclBuilder(false, true);

            foreach (var action in actions)
            {
                if (action == null)
                    continue;

                switch (action)
                {
                    // The first matching case wins, so an action that matches several patterns is
                    // handled only by the earliest one.
                    case ZWaveActionMultiswitch multiswitchAction:
                        AddMultiswitchActions(multiswitchAction, builder);
                        break;
                    case ZWaveActionSwitch switchAction:
                        AddSwitchActions(switchAction, builder);
                        break;
                    case ZWaveActionThermostat thermostatAction:
                        AddThermostatActions(thermostatAction, builder);
                        break;
                }
            }
            return builder.Build($"{sectorId} done");
        }
        
        private void AddMultiswitchActions(ZWaveActionMultiswitch multiswitchAction, TclBuilder actionsTclBuilder)
        {
            if (multiswitchAction == null) return;

            // A null TurnOn adds no command. True turns the dimmer on at LevelPercent, and false
            // turns it off.
            if (multiswitchAction.TurnOn.HasValue)
            {
                if (multiswitchAction.TurnOn.Value)
                    actionsTclBuilder.TurnOnDimmer(multiswitchAction.Node, multiswitchAction.LevelPercent);
                else actionsTclBuilder.TurnOffDimmer(multiswitchAction.Node);
            }
        }
        
        private void AddThermostatActions(ZWaveActionThermostat thermostatAction, TclBuilder actionsTclBuilder)
        {
            if (thermostatAction == null) return;

            // A missing temperature is sent as the default value of its type rather than skipped.
            actionsTclBuilder.SetThermostat(thermostatAction.Node, thermostatAction.Temperature.GetValueOrDefault());
        }
        
        private void AddSwitchActions(ZWaveActionSwitch action, TclBuilder actionsTclBuilder)
        {
            if (action == null) return;

            // Same three-way rule as the multiswitch: null adds nothing, and true or false
            // switches the wallplug on or off.
            if (action.TurnOn.HasValue)
            {
                if (action.TurnOn.Value)
                    actionsTclBuilder.TurnOnWallplug(action.Node);
                else actionsTclBuilder.TurnOffWallplug(action.Node);
            }
        }
        
        /// <summary>
        /// Builds one sector image from an id, a name, optional events, a hash function, the object
        /// stored as application data and the TCL text. The hash function is called with each
        /// string's bytes, 0 and -1.
        /// </summary>
        private MultiData CreateMultiData(byte id, string name, IEnumerable<TclEvent> events, Func<byte[], int, int, uint> hashFunction, object objectToSerialize, string tcl )
        {
            // Writes indented JSON with enums as names. The simple assembly format matters only
            // where type names are emitted.
            var serializedText = Newtonsoft.Json.JsonConvert.SerializeObject(
                objectToSerialize,
                Newtonsoft.Json.Formatting.Indented,
                new Newtonsoft.Json.JsonSerializerSettings()
                {
                    TypeNameAssemblyFormatHandling = Newtonsoft.Json.TypeNameAssemblyFormatHandling.Simple,
                    Converters = new List<Newtonsoft.Json.JsonConverter>
                    {
                        new Newtonsoft.Json.Converters.StringEnumConverter()
                    }
                }
            );

            // Each event becomes three 32-bit hashes: Source from its enum name, and Name and
            // Detail from their text, with a null Name or Detail stored as 0. Null events give an
            // empty table.
            var multiDataEvents = events != null
                ? events.Select(e => new MultiDataEvent
                {
                    Detail = e.Detail is null ? 0 : hashFunction((e.Detail).ToBytes(), 0, -1),
                    Source = hashFunction((e.Source.ToString()).ToBytes(), 0, -1),
                    Name = e.Name is null ? 0 : hashFunction((e.Name).ToBytes(), 0, -1)
                }).ToList()
                : new List<MultiDataEvent>();

            // PartsCount 3 matches the three descriptors added below. EventTableOffset 52 equals
            // the fixed part of MultiDataRulesOptions.Size, so the event table starts right after
            // it.
            var multiData = new MultiData
            {
                Header = new MultiDataHeader
                {
                    Stage = MultiDataHeader.StageMark.Valid,
                    SectorIndex = id,
                    PartDescSize = MultiDataPartDesc.Size,
                    Reserved = 0xff,
                    PartsCount = 3
                },
                Options = new MultiDataRulesOptions
                {
                    RuleNumber = id,
                    NextOptionsPart = 0,
                    Activity = 1,
                    Ownership = 0xff,
                    RightsToView = uint.MaxValue,
                    RightsToModify = uint.MaxValue,
                    RightsToExec = uint.MaxValue,
                    Label = name,
                    EventTableElementSize = MultiDataEvent.Size,
                    EventTableElementsCount = (byte)multiDataEvents.Count,
                    Reserved = 0x00,
                    EventTableOffset = 52,
                    Events = multiDataEvents,
                },
                Tcl = tcl,
                ApplicationData = serializedText
            };

            // Options.Size and Header.Size both depend on lists set here, so the descriptors are
            // built after Options, and the header size is added only once PartsDesc exists.
            // Example: two events, 100 bytes of TCL and 200 bytes of JSON give Options 76 bytes
            // and a header of 24, so the parts are (24, 76), (100, 100) and (200, 200).
            multiData.Header.PartsDesc = new List<MultiDataPartDesc>
            {
                new MultiDataPartDesc
                {
                    FlashOffset = 0,
                    Length = (ushort)multiData.Options.Size,
                },
                new MultiDataPartDesc
                {
                    FlashOffset = (ushort)multiData.Options.Size,
                    Length = (ushort)(multiData.Tcl.ToBytes().Length),
                },
                new MultiDataPartDesc
                {
                    FlashOffset = (ushort)(multiData.Options.Size + multiData.Tcl.ToBytes().Length),
                    Length = (ushort)(multiData.ApplicationData.ToBytes().Length),
                },
            };

            foreach (var part in multiData.Header.PartsDesc)
            {
                //Offsets for each part are incorrect because header size is considered to be zero
                part.FlashOffset += multiData.Header.Size;
            }

            return multiData;
        }

        /// <summary>
        /// Builds a sector whose script is the builder's Build output for the given text alone,
        /// with no events or actions added. It is stored with a configuration at DebugVersion. The
        /// rule starts with empty lists, so its event table is empty.
        /// </summary>
        private MultiData AddDebugLastSector(byte sectorId, Func<byte[], int, int, uint> hashFunction)
        {
            var debugTcl = ((ITclBuilder)new TclBuilder(true, true))
                .Build("[ev_src]-[ev_name]-[ev_detail]");

            var rule = new TclRule
            {
                Name = "DebugSector"
            };

            var debugSector = new SmartHomeConfiguration
            {
                Version = SmartHomeConfiguration.DebugVersion,
                Rules = new List<ITclRule> {rule}
            };

            return CreateMultiData(sectorId, rule.Name, rule.Events, hashFunction, debugSector, debugTcl);
        }
    }
}
