/*
 * A messenger message that carries only its sender; subscribers react to its type alone.
 */
using VALNOTEC.Config.Two.Desktop.Messages;
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Desktop.Messages
{
    public class ClearSearchResultsMessage: MvxMessage
    {
        public ClearSearchResultsMessage(object sender) : base(sender)
        {
        }
    }
}
