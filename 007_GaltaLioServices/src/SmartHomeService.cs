/*
 * Returns an action's text from its GetActionText extension with trailing whitespace trimmed, or
 * an empty string for null.
 */
using System;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Utils.Extensions;

namespace GaltaLio.Services
{
    public class SmartHomeService : ISmartHomeService
    {
        public string GetActionText(TclAction action)
        {
            if (action == null) return string.Empty;

            return action
                .GetActionText()
                .TrimEnd();

        }
    }
}
