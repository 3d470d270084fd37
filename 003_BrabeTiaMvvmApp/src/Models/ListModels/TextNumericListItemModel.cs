/*
 * Text entry whose validator, Functions.IsOnlyDigits, accepts only digits, with the length limit
 * given at construction.
 */
using GaltaLio.Utils;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class TextNumericListItemModel : TextListItemModel
    {
        #region-- public --

        #region-- construction --

        public TextNumericListItemModel(int maxLength) : base(maxLength)
        {
            ValueRegexAction = Functions.IsOnlyDigits;
        }

        #endregion construction

        #endregion public
    }
}
