/*
 * Finds an available version, compares two version strings, skips a version and runs an update
 * asynchronously.
 */
using System.Threading.Tasks;

namespace GaltaLio.Services
{
    public interface IUpdateService
    {
        string GetAvaliableVersion();

        Task<bool> Update();

        bool IsNewerVersionAvailable(bool isSkipVersion);

        bool IsNewerVersionAvailable(string currentVersion, string newVersion);

        void SkipVersion();
    }
}
