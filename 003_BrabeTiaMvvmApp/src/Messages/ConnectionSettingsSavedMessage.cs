/*
 * Messenger notice with no payload; subscribers learn only which sender published it.
 */
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Messages
{
    public class ConnectionSettingsSavedMessage : MvxMessage
    {
        public ConnectionSettingsSavedMessage(object sender) : base(sender)
        {
        }
    }
}
