/*
 * Allocates input line ids and reports capacity, using short for wired ids and uint for wireless
 * ones. Each device category has a matching pair of GetMaxCount and GetCurrentCount, so callers
 * can compare the slots in use with the limit.
 */
using System.Collections.Generic;

namespace GaltaLio.Services
{
    public interface IInputService
    {
        short GetAvailableWiredLineId();
        
        uint GetAvailableWirelessLineId();
        
        IEnumerable<short> GetAvailableWiredLines();
        
        IEnumerable<uint> GetAvailableWirelessLines();

        int GetMaxCountWired();

        int GetMaxCountDetectors();

        int GetMaxCountDetectorsPircam();

        int GetMaxCountKeypads();

        int GetMaxCountSirens();

        int GetCurrentCountWired();

        int GetCurrentCountDetectors();

        int GetCurrentCountKeypads();

        int GetCurrentCountSirens();

        int GetCurrentCountDetectorsPircam();

        bool IsAvailableWirelessLine();
    }
}
