namespace BrabeTia.MvvmApp.Models.ListModels
{
    // Je to to isté ako ComboBoxListItemModel avšak hodnota je obrázok
    public class ComboBoxWithIconItemModel : ComboBoxListItemModel
    {
        public string IconResourceName { get; set; }

        public bool IsSvgImage { get; set; }
    }
}
