/*
 * Reads bundled asset files, as bytes or as text, from an Assets folder next to the executing
 * assembly through the injected file service.
 */
using System.IO;
using System.Reflection;
using GaltaLio.Services;

namespace VALNOTEC.Config.Two.Desktop.Services
{
    public class AssetsDesktopService : AssetsServiceBase
    {
        private readonly IFileService _fileService;
        private readonly string _assetDirectory;

        public AssetsDesktopService(IFileService fileService)
        {
            string assemblyDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // When GetDirectoryName yields null, the bare relative name is used, which resolves
            // against the current working directory.
            _assetDirectory = assemblyDirectory == null ? "Assets" : Path.Combine(assemblyDirectory, "Assets");
            _fileService = fileService;
        }

        public override void SetAssetManager(object assetManager)
        {
            // The desktop host has no asset manager, so this call always throws.
            throw new System.NotSupportedException();
        }

        public override byte[] GetFileAssets(string assetName)
        {
            // Path.Combine places assetName below the asset folder, so "img/logo.png" gives
            // Assets\img/logo.png, while a rooted assetName replaces the folder entirely.
            var path = Path.Combine(_assetDirectory, assetName);
            var file = _fileService.LoadBinaryFile(path);
            return file;
        }

        public override string GetFileTextAssets(string assetName)
        {
            var path = Path.Combine(_assetDirectory, assetName);
            var file = _fileService.LoadTextFile(path);
            return file;
        }
    }
}
