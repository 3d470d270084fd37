/*
 * Tracks smart tag slots: the first index, whether another can be added, and the current and
 * maximum counts.
 */
namespace GaltaLio.Services
{
    public interface ISmartTagService
    {
        uint GetFirstIndex();

        bool CanAddSmartTag();

        int GetMaxCountSmartTags();

        int GetCurrentCountSmartTags();
    }
}
