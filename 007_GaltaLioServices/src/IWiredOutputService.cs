/*
 * Gives the first wired output index and the current and maximum wired output counts.
 */
namespace GaltaLio.Services
{
    public interface IWiredOutputService
    {
        ushort GetFirstIndex();

        int GetMaxCountWired();

        int GetCurrentCountWired();
    }
}
