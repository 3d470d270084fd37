// Stand-in for MvvmCross.UI: MvxVisibility and IMvxNativeVisibility (the platform's visibility mapping).
namespace MvvmCross.UI
{
    public enum MvxVisibility
    {
        Visible,
        Hidden,
        Collapsed
    }

    public interface IMvxNativeVisibility
    {
        object ToNative(MvxVisibility visibility);
    }
}
