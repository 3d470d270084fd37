/*
 * Reads assets from the generated resource manager using the invariant culture. It also leaves
 * file-based asset reading and asset-manager setup to subclasses.
 */
using System.Linq;
using System.Globalization;
using System.Resources;
using GaltaLio.Resources 	;

namespace GaltaLio.Services
{
    public abstract class AssetsServiceBase : IAssetsService
    {
        public abstract void SetAssetManager(object assetManager);

        public byte[] GetResourceAssets(string assetName)
        {
            return (byte[])Assets.ResourceManager.GetObject(assetName, CultureInfo.InvariantCulture);
        }

        public string GetResourceTextAssets(string assetName)
        {
            object obj = Assets.ResourceManager.GetObject(assetName, CultureInfo.InvariantCulture);

            if (obj is string text)
            {
                return text;
            }

            // Non-string resources are widened one byte per char, without UTF-8 decoding, so a
            // multi-byte sequence becomes several characters.
            return new string(((byte[])obj).Select(b => (char)b).ToArray());
        }

        public abstract byte[] GetFileAssets(string assetName);
        public abstract string GetFileTextAssets(string assetName);
    }
}
