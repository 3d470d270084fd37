/*
 * Sequence number and analyzer name shared by every OSM command parameter set.
 */
namespace GaltaLio.Services.OsmCommandClient
{
    public class OsmCommandParamsBase
    {
        public int Sq { get; set; }

        public string AnalyzerName { get; set; }
    }
}
