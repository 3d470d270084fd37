/*
 * A text entry preset for phone numbers: default length 15, Functions.IsPhoneNumberEmptyable as
 * validator, and a lowercase prompt as hint.
 */
using GaltaLio.Resources;
using GaltaLio.Utils;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class PhoneNumberListItemModel : TextListItemModel
    {
        #region-- public --

        #region-- construction --

        public PhoneNumberListItemModel(int maxLength = 15) : base(maxLength)
        {
            ValueRegexAction = Functions.IsPhoneNumberEmptyable;
            Hint = Resource.EnterPhoneNumber.ToLower();
        }

        #endregion construction

        #endregion public
    }
}
