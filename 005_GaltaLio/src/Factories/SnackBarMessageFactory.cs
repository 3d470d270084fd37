using GaltaLio.Models;

namespace GaltaLio.Factories
{
    /// <summary>
    /// Class intended to create snack bar messages
    /// </summary>
    public static class SnackBarMessageFactory
    {
        /// <summary>
        /// Factory method to create an alert message
        /// </summary>
        /// <param name="message">Message text</param>
        /// <returns>Model of a message</returns>
        public static SnackBarMessageModel AlertMessage(string message)
        {
            // Errors use a red-orange icon colour; the colour is a hex RGB string given to the
            // view as it is.
            return new SnackBarMessageModel
            {
                Message = message,
                IconForeground = "#f45c41",
                IconName = "AlertCircle"
            };
        }
        /// <summary>
        /// Factory method to create a warring message
        /// </summary>
        /// <param name="message">Message text</param>
        /// <returns>Model of a message</returns>
        public static SnackBarMessageModel WarringMessage(string message)
        {
            // Warnings share the alert icon with errors and differ only by the orange colour.
            return new SnackBarMessageModel
            {
                Message = message,
                IconForeground = "#FFA500",
                IconName = "AlertCircle"
            };
        }
        /// <summary>
        /// Factory method to create a correct message
        /// </summary>
        /// <param name="message">Message text</param>
        /// <returns>Model of a message</returns>
        public static SnackBarMessageModel CorrectMessage(string message)
        {
            // Success uses a separate check-mark icon in green.
            return new SnackBarMessageModel
            {
                Message = message,
                IconForeground = "#68f442",
                IconName = "CheckboxMarkedCircle"
            };
        }
    }
}
