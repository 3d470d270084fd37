namespace GaltaLio.Services
{
    /// <summary>
    /// Reads bundled assets through a platform asset manager set beforehand.
    /// </summary>
    public interface IAssetsService
    {
        void SetAssetManager(object assetManager);

        byte[] GetResourceAssets(string assetName);

        string GetResourceTextAssets(string assetName);

        byte[] GetFileAssets(string assetName);

        string GetFileTextAssets(string assetName);
    }
}
