/*
 * Assembles a Tcl script as text by appending each command's ToTcl output to one StringBuilder, so
 * commands appear in the order the fluent calls are made. With the header flag, the constructor
 * first sets EVENT to the current event's source, name and detail joined by hyphens, and
 * TIME_EVENT to source and name only. The event conditions built later read these variables. Event
 * methods wrap the given Tcl content in if commands, and device methods append Z-Wave commands.
 * Build optionally appends a return command and yields the text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using GaltaLio.Tcl.Domain;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Commands;
using GaltaLio.Tcl.Domain.Commands.Tcl;
using GaltaLio.Tcl.Domain.Commands.ZWave;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Utils;

namespace GaltaLio.Tcl.Builder
{
    public class TclBuilder : ITclBuilder
    {
        /// <summary>
        /// Tcl variable holding "source-name-detail" of the current event; conditions compare
        /// against $EVENT.
        /// </summary>
        private const string EventLabel = "EVENT";
        /// <summary>
        /// Tcl variable holding only source and name, so time conditions can match TIME-MINUTE_TICK
        /// whatever the detail.
        /// </summary>
        private const string TimeEventLabel = "TIME_EVENT";
        private readonly bool _addHeader;
        private readonly bool _addEndingCommands;
        /// <summary>
        /// Not readonly because WrapToCommand replaces the builder with one holding the bracketed
        /// text.
        /// </summary>
        private StringBuilder _resultBuilder;
        public TclBuilder(bool addHeader, bool addEndingCommands)
        {
            _addHeader = addHeader;
            _addEndingCommands = addEndingCommands;
            _resultBuilder = new StringBuilder();
            // The header is written at construction so it precedes every other command.
            if (_addHeader)
            {
                AddHeader();
            }
        }

        public ITclBuilder ReactOnEvent(string zoneEvent, string tclContent)
        {
            // A null or empty event appends nothing, and tclContent is dropped.
            if (string.IsNullOrEmpty(zoneEvent))
            {
                return this;
            }
            // For example "ZONE-OPEN-1" gives the condition $EVENT eq "ZONE-OPEN-1"; escaping
            // keeps quotes, brackets and dollars in the name from ending the string or being
            // substituted.
            var ifCommand = new IfCommand($"${EventLabel} eq \"{EscapeTclWord(zoneEvent)}\"", tclContent);
            AddCommand(ifCommand);
            return this;
        }

        public ITclBuilder ReactOnEvents(IEnumerable<TclEvent> zoneEvents, string tclContent)
        {
            // Null or empty input appends nothing.
            if (zoneEvents == null || !zoneEvents.Any())
            {
                return this;
            }
            // All conditions go inside one or-command, so the content runs if any event matches.
            var resultScript = "[|| ";
            var ending = "]";
            var commandBuilder = new StringBuilder(resultScript);
            // add simple events as condition
            var simpleEvents = zoneEvents.Where(e => e is ITclSimpleEvent);
            // Simple events become one list membership test. For example, ZONE-OPEN-1 and
            // CPX-ARM-0 give [in $EVENT {ZONE-OPEN-1 CPX-ARM-0}]; escaped spaces keep each key one
            // list element.
            var simpleEventsScript = simpleEvents.Count() > 0 ? $"[in ${EventLabel} {{{string.Join(" ", simpleEvents.Select(e => EscapeTclWord(e.Source + "-" + e.Name + "-" + e.Detail)))}}}]" : null;
            if (simpleEventsScript != null)
            {
                // A separator is added only once something beyond "[|| " has been written; each
                // group below repeats this check.
                if (commandBuilder.Length > resultScript.Length)
                {
                    commandBuilder.Append(" \r\n\t");
                }
                commandBuilder.Append(simpleEventsScript);
            }
            
            // add equal events as condition
            var equalEvents = zoneEvents.Where(e => e is ITclEqualEvent).Select(e => e as ITclEqualEvent);
            // Each equal event needs the exact event, a -value key in ev_data, and that value
            // equal to Value. With Value 5 the last test is [== 5 [dict getdef [ev_data] -value
            // 0]].
            var equalEventsScript = equalEvents.Count() > 0 ? string.Join(" \r\n\t", equalEvents.Select(e => $"[&& [eq ${EventLabel} \"{EscapeTclWord(e.Source + "-" + e.Name + "-" + e.Detail)}\"] [dict exists [ev_data] -value] [== {e.Value} [dict getdef [ev_data] -value 0]]]")) : null;
            if (equalEventsScript != null)
            {
                if (commandBuilder.Length > resultScript.Length)
                {
                    commandBuilder.Append(" \r\n\t");
                }
                commandBuilder.Append(equalEventsScript);
            }
            
            // add range events as condition
            var rangeEvents = zoneEvents.Where(e => e is ITclRangeEvent).Select(e => e as ITclRangeEvent);
            // Matches when the new -value lies inside the inclusive range and the previous -was
            // lay outside it, so the content runs on entering the range, not while staying in it.
            // With range 20–25, was 18 and value 22 match, while was 21 and value 22 do not.
            var rangeEventsScript = rangeEvents.Count() > 0 ? string.Join(" \r\n\t", rangeEvents.Select(e =>
                $"[&& [eq ${EventLabel} \"{EscapeTclWord(e.Source + "-" + e.Name + "-" + e.Detail)}\"] [dict exists [ev_data] -value] [dict exists [ev_data] -was] \r\n" +
                $"\t[&& [<= [dict getdef [ev_data] -value 0] {e.UpperValue}] [>= [dict getdef [ev_data] -value 0] {e.LowerValue}]] \r\n" +
                $"\t[|| [< [dict getdef [ev_data] -was 0] {e.LowerValue}] [> [dict getdef [ev_data] -was 0] {e.UpperValue}]]]")) : null;
            if (rangeEventsScript != null)
            {
                if (commandBuilder.Length > resultScript.Length)
                {
                    commandBuilder.Append(" \r\n\t");
                }
                commandBuilder.Append(rangeEventsScript);
            }
            
            // add time events as condition
            var timeEvents = zoneEvents.Where(e => e is ITclTimeEvent).Select(e => e as ITclTimeEvent);
            string timeEventsScript = null;
            if (timeEvents.Count() > 0)
            {
                // The dt variable is set by a command appended before the if command added at the
                // end, so $dt exists when the condition is evaluated.
                var dtCommand = new SetCommand("dt", "[dict getdef [ev_data] -dt 0]");
                AddCommand(dtCommand);
                timeEventsScript = string.Join(" \r\n\t", timeEvents.Select(e =>
                    {
                        // Day names are the first three letters of the enum names, which equal what
                        // "clock format %a" gives.
                        var daysOfWeekLocal = string.Join(" ", e.DaysOfWeek.Select(day => day.ToString().Substring(0, 3)));
                        // With Time 07:30 and Monday plus Friday this tests [in [clock format $dt
                        // -format %a] {Mon Fri}] and [eq 07:30 ...]. The escaped colon in the
                        // format string yields a literal ':', and the date part of Time is
                        // ignored.
                        return $"[&& [eq $TIME_EVENT {{TIME-MINUTE_TICK}}] [in [clock format $dt -format %a] {{{daysOfWeekLocal}}}] " +
                               $"[eq {e.Time:HH\\:mm} [clock format $dt -format %H:%M]]]";
                    }
                ));
            }
            if (timeEventsScript != null)
            {
                if (commandBuilder.Length > resultScript.Length)
                {
                    commandBuilder.Append(" \r\n\t");
                }
                commandBuilder.Append(timeEventsScript);
            }
            
            // add scene-events as condition
            var sceneEvents = zoneEvents.Where(e => e is ITclSceneEvent).Select(e => e as ITclSceneEvent);
            // Scene conditions compare only the event detail with the escaped scene name.
            var sceneEventsScript = sceneEvents.Count() > 0 ? string.Join(" \r\n\t", sceneEvents.Select(scene => $"[eq [ev_detail] \"{EscapeTclWord(scene.SceneName)}\"]")) : null;
            if (sceneEventsScript != null)
            {
                if (commandBuilder.Length > resultScript.Length)
                {
                    commandBuilder.Append(" \r\n\t");
                }
                commandBuilder.Append(sceneEventsScript);
            }
            
            
            commandBuilder.Append(ending);
            // If no group was written, for example when no event implements any of the interfaces
            // above, the text is just "[|| ]". The always-false [== 1 0] is used instead, so the
            // content never runs.
            var ifCommand = new IfCommand(commandBuilder.Length > resultScript.Length + ending.Length ? commandBuilder.ToString() : $"[== 1 0]", tclContent);
            AddCommand(ifCommand);
            return this;
        }

        public ITclBuilder TurnOnWallplug(int node)
        {
            var command = new ZwSwitchCommand(ZwSwitchCommand.ZwSwitchCommandType.Set, node)
                          {
                              Value = "ON"
                          };
            AddCommand(command);
            return this;
        }

        public ITclBuilder TurnOffWallplug(int node)
        {
            var command = new ZwSwitchCommand(ZwSwitchCommand.ZwSwitchCommandType.Set, node)
                          {
                              Value = "OFF"
                          };
            AddCommand(command);
            return this;
        }
        
        public ITclBuilder TurnOffDimmer(byte node)
        {
            var command = new ZwMultiSwitchCommand(ZwMultiSwitchCommand.ZwMultiSwitchCommandType.Set, node)
                          {
                              Value = "OFF"
                          };
            AddCommand(command);
            return this;
        }
        
        public ITclBuilder TurnOnDimmer(byte node, int? levelPercent)
        {
            var command = new ZwMultiSwitchCommand(ZwMultiSwitchCommand.ZwMultiSwitchCommandType.Set, node)
                          {
                              Value = levelPercent > 0 ? levelPercent.ToString() : "ON"
                          };
            AddCommand(command);
            return this;
        }

        public ITclBuilder SetThermostat(int node, int value)
        {
            var command = new ZwThermostatCommand(ZwThermostatCommand.ZwThermostatCommandType.Set, node)
                          {
                              Value = value.ToString()
                          };
            AddCommand(command);
            return this;
        }
        
        public ITclBuilder AddScene(string name, string actions)
        {
            // Name "Good night" gives SCENE-RUN-Good\ night, which Tcl reads inside the quotes as
            // "SCENE-RUN-Good night".
            var command = new IfCommand($"[eq ${EventLabel} \"{EscapeTclWord("SCENE-RUN-" + name)}\"]", actions);
            AddCommand(command);
            return this;
        }

        public ITclBuilder GetThermostat(int node)
        {
            var command = new ZwThermostatCommand(ZwThermostatCommand.ZwThermostatCommandType.Get, node);
            AddCommand(command);
            return this;
        }

        public ITclBuilder Print(string content)
        {
            var command = new PutsCommand(content);
            AddCommand(command);
            return this;
        }

        public ITclBuilder WrapToCommand()
        {
            // Everything written so far, header included, is trimmed of trailing whitespace and
            // put inside square brackets; later commands land after the closing bracket.
            var result = _resultBuilder.ToString();
            var scriptAsCommand = WrapToCommand(result);
            _resultBuilder = new StringBuilder(scriptAsCommand);
            return this;
        }
        
        private string WrapToCommand(string value)
        {
            return $"[{value.TrimEnd()}]";
        }

        /// <summary>
        /// Backslash-escapes Tcl special characters and spaces, so a value stays one word with no
        /// substitution. Line breaks and tabs become \n, \r and \t escapes. For example, a[b] c
        /// becomes a\[b\]\ c; null or empty input gives an empty string.
        /// </summary>
        private static string EscapeTclWord(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return string.Empty;
            }
            var builder = new StringBuilder(value.Length);
            foreach (var c in value)
            {
                switch (c)
                {
                    case '\\':
                    case '[':
                    case ']':
                    case '$':
                    case '"':
                    case '{':
                    case '}':
                    case ';':
                    case ' ':
                        builder.Append('\\').Append(c);
                        break;
                    case '\n':
                        builder.Append("\\n");
                        break;
                    case '\r':
                        builder.Append("\\r");
                        break;
                    case '\t':
                        builder.Append("\\t");
                        break;
                    default:
                        builder.Append(c);
                        break;
                }
            }
            return builder.ToString();
        }

        public ITclBuilder GetDeviceBatteryState(int node)
        {
            var command = new ZwBatteryCommand(node);
            AddCommand(command);
            return this;
        }

        public ITclBuilder GetDeviceTemperature(int node)
        {
            var command = new ZwTemperatureCommand(node);
            AddCommand(command);
            return this;
        }

        /// <summary>
        /// ITclBuilder has no such method, so this is reachable only through a TclBuilder
        /// reference.
        /// </summary>
        public ITclBuilder GetDevicePower(int node)
        {
            var command = new ZwPowerCommand(node);
            AddCommand(command);
            return this;
        }

        public string Build(string returnValue)
        {
            // Without the ending flag the text is returned as built and returnValue is ignored;
            // the builder keeps its text, so later calls continue from it.
            if (_addEndingCommands)
            {
                AddReturnCommand(returnValue);
            }
            return _resultBuilder.ToString();
        }

        public ITclBuilder AddRawTcl(string content)
        {
            // Appended as given, with no escaping and no added line break.
            _resultBuilder.Append(content);
            return this;
        }

        public string Build()
        {
            if (_addEndingCommands)
            {
                // The same as Build(string) with an empty return value.
                AddReturnCommand(string.Empty);
            }
            return _resultBuilder.ToString();
        }

        private void AddHeader()
        {
            var sourceLabel = TclEventTypes.Source.EnumDescriptionToString();
            var nameLabel = TclEventTypes.Name.EnumDescriptionToString();
            var detailLabel = TclEventTypes.Detail.EnumDescriptionToString();
            // Each label is called as a command, so at run time EVENT holds the three results
            // joined by hyphens, such as ZONE-OPEN-1.
            var eventCommand = new SetCommand(EventLabel, $"\"[{sourceLabel}]-[{nameLabel}]-[{detailLabel}]\"");
            AddCommand(eventCommand);
            
            var timeEventCommand = new SetCommand(TimeEventLabel, $"\"[{sourceLabel}]-[{nameLabel}]\"");
            AddCommand(timeEventCommand);
        }
        
        private void AddReturnCommand(string value)
        {
            var command = new ReturnCommand
                          {
                              Value = value
                          };
            AddCommand(command);
        }

        private void AddCommand(ITclCommand command)
        {
            // Every command passes through here and is appended directly, so any separation
            // between commands comes from each command's own ToTcl text.
            var commandAsTcl = command.ToTcl();
            _resultBuilder.Append(commandAsTcl);
        }
    }
}
