/*
 * Plain pair of a configuration's title text and its description.
 */
namespace VALNOTEC.Config.Two.Core.Models
{
    public class ConfigurationTitle
    {
        public string Title { get; set; }
        public string Description { get; set; }
    }
}
