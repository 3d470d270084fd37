using GaltaLio.Services;
using MvvmCross;
using NLog.Config;
using NLog.LayoutRenderers;
using NLog.LayoutRenderers.Wrappers;
using System.Globalization;

namespace BrabeTia.Desktop.Utils
{
    /// <summary>
    /// Layout renderer that transform all data to it represented as AES256 encoded string
    /// </summary>
    [LayoutRenderer("Encrypt")]
    [AmbientProperty("Encrypt")]
    [ThreadAgnostic]
    public sealed class EncryptLayoutRendererWrapper : WrapperLayoutRendererBase
    {
        public EncryptLayoutRendererWrapper ()
        {
            // Defaults to invariant culture so the output does not depend on the machine's
            // regional settings.
            Culture = CultureInfo.InvariantCulture;
        }
        /// <summary>
        /// Culture used to get cipher of layout data
        /// </summary>
        public CultureInfo Culture { get; set; }

        /// <summary>
        /// Transforms text to AES256 encoded string
        /// </summary>
        /// <param name="text">Text to transform</param>
        /// <returns>Cipher text</returns>
        protected override string Transform(string text)
        {
            // Any failure resolving the service or encrypting yields an empty string, so the log
            // entry is written blank instead of making logging throw.
            string result = string.Empty;
            try
            {
                result = Mvx.IoCProvider.Resolve<ICryptographyService>().AES256Encode(text);
            }
            catch { }
            return result;
        }
    }
}
