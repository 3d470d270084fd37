/*
 * Builds a message and, during construction, edits smart home rules that reference missing nodes.
 * The edits are made before any subscriber receives the message.
 */
using GaltaLio.DataContext;
using GaltaLio.Tcl.Domain.Rules;
using VALNOTEC.Config.Two.Core.Utils;
using MvvmCross.Plugin.Messenger;
using System.Collections.Generic;
using System.Linq;

namespace VALNOTEC.Config.Two.Core.Messages.SmartHome
{
	public class SmartConfigurationRemoveMissingDevicesMessage : MvxMessage
	{
		public ICollection<int> ConnectedNodes { get; }
		public int ModifiedRules { get; }
		public int ModifiedScenes { get; }

		public SmartConfigurationRemoveMissingDevicesMessage(
			object sender, 
			IList<ITclRule> rulesToModify, 
			ICollection<int> nodes, 
			IDataContext context,
			bool removeFully) : base(sender)
		{
			foreach (var rule in rulesToModify)
			{
				// In full removal mode, each rule is dropped from the context's rule collection
				// and node stripping is skipped.
				if (removeFully)
				{
					context.CpxObservableDevice.SmartHomeConfiguration.Rules.Remove(rule);
					continue;
				}

				SmartHomeHelper.RemoveConnectedNodesFromRule(rule, nodes);

				// When stripping the nodes leaves a rule with no actions or no events, the rule is
				// added to SmartHomeHelper.EmptyRules rather than deleted here.
				if (rule.Actions.Count() == 0 || rule.Events.Count() == 0)
				{
					SmartHomeHelper.EmptyRules.Add(rule);
				}
			}

			// ModifiedRules counts every rule passed in, including any that stripping left
			// unchanged.
			ConnectedNodes = nodes.ToList();
			ModifiedRules = rulesToModify.Count();
		}
	}
}
