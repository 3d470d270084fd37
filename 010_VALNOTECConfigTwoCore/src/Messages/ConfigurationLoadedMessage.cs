/*
 * Carries its sender and three settable flags: whether to update the file context, whether to
 * update the device context, and whether to validate errors.
 */
using MvvmCross.Plugin.Messenger;

namespace VALNOTEC.Config.Two.Core.Messages
{
    public class ConfigurationLoadedMessage : MvxMessage
    {
        public bool UpdateFileContext { get; set; }

        public bool UpdateDeviceContext { get; set; }

        public bool ValidateErrors { get; set; }

        /// <summary>
        /// The three-argument form delegates to the full constructor with ValidateErrors false.
        /// </summary>
        public ConfigurationLoadedMessage(object sender, bool updateFile, bool updateDevice) : this(sender, updateFile, updateDevice, false)
        {
        }

        public ConfigurationLoadedMessage(object sender, bool updateFile, bool updateDevice, bool validateError) : base(sender)
        {
            UpdateDeviceContext = updateDevice;
            UpdateFileContext = updateFile;
            ValidateErrors = validateError;
        }
    }
}
