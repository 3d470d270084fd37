/*
 * Text entry validated with Functions.IsWirelessDeviceSerialNumberCharacter, whose length limit
 * can be changed after construction.
 */
using GaltaLio.Utils;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class SerialTextListItemModel : TextListItemModel
    {
        #region-- public --

        #region-- construction --

        public SerialTextListItemModel(int maxLength) : base(maxLength)
        {
            ValueRegexAction = Functions.IsWirelessDeviceSerialNumberCharacter;
        }

        /// <summary>
        /// Exposes the protected MaxLength setter to callers.
        /// </summary>
        public void UpdateMaxLength(int maxLength)
        {
            MaxLength = maxLength;
        }

        #endregion construction

        #endregion public
    }
}
