/*
 * Rebuilds received bytes from log text, such as the "Read RAW: " lines SerialPortAdapter.Read
 * writes, by joining every hex run.
 */
using GaltaLio.Utils;
using System.Linq;
using System.Text.RegularExpressions;

namespace VALNOTEC.Config.Two.Desktop.Services.DebugService
{
    public class DebugService : IDebugService
    {
        public byte[] ParseDeviceStatusLog(string fileDataText)
        {
            const string regex = @"RAW: [A-F0-9]*";

            MatchCollection matches = Regex.Matches(fileDataText, regex);
            // Each match keeps only the text after its first space; "RAW: 0A1B" and "RAW: FF" join
            // to "0A1BFF".
            var lines = matches.Cast<Match>()
                .Select(match => match.Value.Substring(match.Value.IndexOf(' ') + 1,
                    match.Value.Length - match.Value.IndexOf(' ') - 1));
            
            return GaltaLio.Utils.Converters.HexToBytes(string.Join("", lines));
        }
    }
}
