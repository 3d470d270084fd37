/*
 * A label item with a header, a hint, and a hint view that empties once Text has content. Any
 * header change also fires ChangeStateAction.
 */
using GaltaLio.Resources;

namespace BrabeTia.MvvmApp.Models.ListModels
{
    public class LabelListItemModel : ListItemModel
    {
        private string _header = string.Empty;
        public string Header
        {
            get => _header;
            set
            {
                SetProperty(ref _header, value);
                ChangeStateAction?.Invoke();
            }
        }

        private string _hintObservable = Resource.TextHint;
        public string HintObservable
        {
            // Shows the stored hint only while Text is null or empty; for example, a Text of "abc"
            // yields an empty hint.
            get => string.IsNullOrEmpty(Text) ? _hintObservable : string.Empty;
            set => SetProperty(ref _hintObservable, value);
        }

        private string _hint = Resource.TextHint;
        public string Hint
        {
            get => _hint;
            set
            {
                SetProperty(ref _hint, value);
                // Keeps HintObservable's stored value in step, so the shown hint follows Hint.
                HintObservable = _hint;
            }
        }

        /// <summary>
        /// A hidden item reports an empty value.
        /// </summary>
        public string VisibleValue => IsVisible ? _header : string.Empty;
    }
}
