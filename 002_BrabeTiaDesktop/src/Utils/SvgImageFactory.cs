using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Resources;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Desktop.Models;
using NLog;
using SharpVectors.Converters;
using SharpVectors.Renderers.Wpf;

namespace BrabeTia.Desktop.Utils
{
    /// <summary>
    /// Process-wide cache of SVG icons keyed by file or resource name without extension.
    /// </summary>
    public static class SvgImageFactory
    {
        /// <summary>
        /// Contains loaded svg images in form of Svg Image Model
        /// </summary>
        public static Dictionary<string, SvgImageModel> SvgImages
        {
            get;
            private set;
        } = new Dictionary<string, SvgImageModel>();

        /// <summary>
        /// Reader settings
        /// </summary>
        private readonly static WpfDrawingSettings readerSettings = new WpfDrawingSettings()
        {
            IncludeRuntime = true,
            TextAsGeometry = true,
            OptimizePath = true
        };


        private readonly static ILogger _logger = LogManager.GetCurrentClassLogger();

        /// <summary>
        /// Add image into image collection from file
        /// </summary>
        /// <param name="fileName">Path to file</param>
        /// <returns>Return true if successful, otherwise false</returns>
        public static bool AddFromFile(string fileName)
        {
            try
            {
                using (var reader = new FileSvgReader(readerSettings, false))
                {
                    var image = new SvgImageModel(reader.Read(fileName));
                    // Dictionary.Add throws on a duplicate key, so a second image with the same
                    // name is logged and reported as failure rather than replacing the first.
                    SvgImages.Add(Path.GetFileNameWithoutExtension(fileName), image);
                }
            }
            catch (Exception e)
            {
                _logger.Error($"Cannot create svg image from file {fileName}: {e}");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Add image into image collection from resources provided in assembly
        /// </summary>
        /// <param name="resourceName">Resource name</param>
        /// <returns>Return true if successful, otherwise false</returns>
        public static bool AddFromResource(string resourceName)
        {
            try
            {
                // Bytes are widened one by one into chars, so only single-byte text such as ASCII
                // is read correctly; multi-byte UTF-8 characters are split.
                using (var reader = new FileSvgReader(readerSettings, false))
                using (StringReader rdr = new StringReader(new string(((byte[])Assets.ResourceManager.GetObject(resourceName, CultureInfo.InvariantCulture)).Select(b => (char)b).ToArray())))
                {
                    var image = new SvgImageModel(reader.Read(rdr));
                    SvgImages.Add(Path.GetFileNameWithoutExtension(resourceName), image);
                }
            }
            catch (Exception e)
            {
                _logger.Error($"Cannot create svg image from resource {resourceName}: {e}");
                return false;
            }
            return true;
        }

        /// <summary>
        /// Find all resources that represents svg image and Add images into image collection from resources provided in this assembly
        /// </summary>
        /// <returns>Number of successfully added images</returns>
        public static int GetAllResources()
        {
            var result = 0;

            try
            {
                var resourceSet = new ResourceManager(typeof(Assets)).GetResourceSet(CultureInfo.InvariantCulture, true, true);

                // Only resources whose name starts with "SVG_" are treated as images.
                foreach (var entry in resourceSet.Cast<DictionaryEntry>().Where(e => (e.Key.ToString().StartsWith("SVG_"))))
                {
                    // A failing resource is counted out but does not stop the rest from loading.
                    if (AddFromResource(entry.Key.ToString()))
                        result++;
                }
            }
            catch(Exception e)
            {
                _logger.Error($"Error reading svg images from resources: {e}");
                // Returns the count reached before the failure, so a partial load is still
                // reported.
                return result;
            }
            return result;
        }
    }

}
