/*
 * Messenger payload carrying one flag, fixed at construction, that states whether the connection
 * is up, together with the sender that published it.
 */
using MvvmCross.Plugin.Messenger;

namespace BrabeTia.MvvmApp.Messages
{
    public class ConnectionStatusChangedMessage : MvxMessage
    {
        #region-- public --

        #region-- public properties --

        public bool IsConnected { get; }

        #endregion public properties

        #region-- construction --

        public ConnectionStatusChangedMessage(object sender, bool isConnected) : base(sender)
        {
            IsConnected = isConnected;
        }

        #endregion construction

        #endregion public
    }
}
