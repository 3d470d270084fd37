/*
 * Tracks remote controller slots: the first index, whether another can be added, and the current
 * and maximum counts.
 */
namespace GaltaLio.Services
{
    public interface IRemoteControllerService
    {
        uint GetFirstIndex();

        bool CanAddRemoteController();

        int GetMaxCountRemotes();

        int GetCurrentCountRemotes();
    }
}
