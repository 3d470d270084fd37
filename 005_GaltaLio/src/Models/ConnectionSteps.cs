/*
 * A list of step items that can also remove an item by its step value.
 */
namespace GaltaLio.Models
{
    using System;
    using System.Collections.Generic;
    using System.Linq;

    using GaltaLio.Utils;

    public class ConnectionSteps : List<ConnectionStepItem>
    {
        /// <summary>
        /// SingleOrDefault throws when more than one item has this step; the catch turns that into
        /// no match, so nothing is removed for duplicates or for an absent step.
        /// </summary>
        public void Remove(UniversalValue value)
        {
            ConnectionStepItem item = null;
            try
            {
                item = this.SingleOrDefault(i => i.Step == value);
            }
            catch (Exception)
            {
                item = null;
            }

            if (item != null)
            {
                this.Remove(item);
            }
        }
    }
}
