/*
 * A TextListItemModel with the given maximum length whose value check is
 * Functions.IsOnlyHexCharacters.
 */
namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class HexTextListItemModel : TextListItemModel
    {
        public HexTextListItemModel(int maxLength) : base(maxLength)
        {
            ValueRegexAction = GaltaLio.Utils.Functions.IsOnlyHexCharacters;
        }
    }
}
