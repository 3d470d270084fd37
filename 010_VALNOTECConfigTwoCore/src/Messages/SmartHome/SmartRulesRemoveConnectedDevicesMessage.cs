/*
 * Works out which of the given rule connectors, such as partitions, inputs and outputs, are used
 * by existing smart home rule events. It does this while the message is being constructed.
 */
using GaltaLio.DataContext;
using GaltaLio.Tcl.Domain.Events;
using VALNOTEC.Config.Two.Core.Utils;
using VALNOTEC.Config.Two.Core.ViewModels;
using GaltaLio.Utils;
using MvvmCross.Plugin.Messenger;
using System.Collections.Generic;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.Messages.SmartHome
{
	public class SmartRulesRemoveConnectedDevicesMessage : MvxMessage
	{
		public ICollection<int> ConnectedZones { get; }
		public ICollection<int> ZonesWithRules { get; }
		public bool DisconnectOnly { get; set; }

		public SmartRulesRemoveConnectedDevicesMessage(object sender, ICollection<object> elements, IDataContext context) : base(sender)
		{
			// Connector ids are shifted by one, so a connector with Id 4 becomes 5. Elements of
			// any other kind map to -1.
			var connectedZones = elements.Select(el => el switch
			{
				ISmartRuleConnector<GaltaLio.Domain.Partitions.IPartition> partitionConnector => partitionConnector.Connector.Id + 1,
				ISmartRuleConnector<GaltaLio.Domain.Inputs.IInput> input => input.Connector.Id + 1,
				ISmartRuleConnector<GaltaLio.Domain.Outputs.IOutput> output => output.Connector.Id + 1,
				_ => -1
			});

			// Drops the -1 placeholders, keeping only the numbers that came from recognised
			// connectors.
			ConnectedZones = connectedZones.Where(i => i >= 0).ToList();

			// Collects the numbers from rule events whose name starts with a listed prefix and
			// whose Detail contains only digits. For example, an ALARM_ event with Detail "5"
			// yields 5.
			var allZonesInRulesEvents = context.CpxObservableDevice.SmartHomeConfiguration.Rules
				.SelectMany(r => r.Events)
				.Where(ev => EventNameIsValid(ev.Name))
				.Where(ev => ev.Detail.IsOnlyDigits())
				.Select(ev => int.Parse(ev.Detail));

			// Intersect returns distinct values. Only digit-only details are parsed, so the -1
			// placeholders in the unfiltered sequence can never match.
			ZonesWithRules = allZonesInRulesEvents.Intersect(connectedZones).ToList();
		}

		/// <summary>
		/// Returns true as soon as the name starts with any entry in MatchingEventPrefixes, and
		/// returns false when no entry matches.
		/// </summary>
		private bool EventNameIsValid(string name)
		{
			foreach (var prefix in MatchingEventPrefixes)
			{
				if (name.StartsWith(prefix))
				{
					return true;
				}
			}
			return false;
		}

		/// <summary>
		/// Event name prefixes whose Detail is treated as a connector number. The list is static
		/// and shared by every instance.
		/// </summary>
		public static ICollection<string> MatchingEventPrefixes = new List<string>
		{
			"ALARM_",
			"TAMPER_",
			"SERVICE_",
			"MALFUNCTION_",
			"BATTERY_",
			"COMMUNICATION_",
			"INPUT_",
			"OUTPUT_",
			"PARTITION_"
		};
	}
}
