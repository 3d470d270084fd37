/*
 * Carries a collection of colored text items and an auto-scroll flag from a sender to messenger
 * subscribers; both are fixed at construction, and the collection reference is stored as given.
 */
using GaltaLio.Models;
using MvvmCross.Plugin.Messenger;
using System.Collections.Generic;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class AppendCollectionOfTextMessage : MvxMessage
    {
        public AppendCollectionOfTextMessage(object sender, ICollection<ColoredText> coloredTextCollection, bool isAutoScrolling) : base(sender)
        {
            ColoredTextCollection = coloredTextCollection;
            IsAutoScrolling = isAutoScrolling;
        }

        public ICollection<ColoredText> ColoredTextCollection { get; }

        public bool IsAutoScrolling { get; }
    }
}
