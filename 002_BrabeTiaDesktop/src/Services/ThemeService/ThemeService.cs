/*
 * Applies colour themes by overwriting brushes in the application's merged theme
 * ResourceDictionary. The constructor finds that dictionary once, by its pack-URI source. Both
 * load methods deserialize a list of name and colour pairs and replace each matching brush in
 * place. One reads an XML file under Assets\Themes next to the assembly, and the other reads an
 * embedded Assets resource. A failed load is logged and returns false, and only a successful load
 * updates LastUsedTheme.
 */
using BrabeTia.Desktop.Models;
using GaltaLio.Resources;
using NLog;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Media;
using System.Xml.Serialization;

namespace BrabeTia.Desktop.Services.ThemeService
{
    public class ThemeService
        : IThemeService
    {
        private readonly string _themesDirectory;
        private readonly ResourceDictionary themesResource;

        private readonly ILogger _logger;

        public string LastUsedTheme { get; set; }

        public Brush GetBrush(string colorName)
        {
            // A value that is not a SolidColorBrush makes this cast throw.
            return (SolidColorBrush)themesResource[colorName];
        }

        public ThemeService()
        {
            _logger = LogManager.GetCurrentClassLogger();

            var binDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // GetDirectoryName returns null for a root path, and the relative path then resolves
            // against the current directory.
            _themesDirectory = binDir == null ? "Assets\\Themes" : Path.Combine(binDir, "Assets\\Themes");

            // SingleOrDefault gives null when no merged dictionary's source matches the
            // Themes/Theme component path of this assembly, and throws when more than one matches.
            themesResource = Application.Current.Resources.MergedDictionaries
                .Where(rd => rd.Source != null)
                .SingleOrDefault(rd => Regex.Match(rd.Source.OriginalString, @"(\/BrabeTia.Desktop;component\/Themes\/)((Theme))").Success);
        }

        public bool LoadThemeFile(string themeName)
        {
            try
            {
                // The theme name is a file name without extension, so "Dark" opens
                // Assets\Themes\Dark.xml.
                var file = Path.Combine(_themesDirectory, themeName) + ".xml";

                var xs = new XmlSerializer(typeof(List<ThemeBrushSerializable>));
                using (var fs = File.OpenRead(file))
                {
                    var serialized = (List<ThemeBrushSerializable>)xs.Deserialize(fs);
                    // Select is lazy, so brushes are built inside the foreach. A bad colour string
                    // throws there, possibly after earlier brushes have already been replaced.
                    var newBrushes = serialized.Select(t => new ThemeBrush
                    {
                        Name = t.Name,
                        Brush = new SolidColorBrush((Color)ColorConverter.ConvertFromString(t.Color))
                    });

                    foreach (var brush in newBrushes)
                    {
                        // Theme entries use a Base_ prefix where the dictionary keys use
                        // MaterialDesign, so Base_Paper becomes MaterialDesignPaper. Names with no
                        // matching key are skipped.
                        var resKey = brush.Name.Replace("Base_", "MaterialDesign");
                        if (themesResource.Contains(resKey))
                        {
                            // Assigning a new instance to the key updates every element that
                            // references it through DynamicResource.
                            themesResource[resKey] = brush.Brush;
                        }
                    }
                }

                LastUsedTheme = themeName;
            }
            catch (Exception e)
            {
                _logger.Error($"Error loading theme {themeName}: {e}");
                return false;
            }

            return true;
        }

        public bool LoadThemeResources(string themeName)
        {
            try
            {
                var xs = new XmlSerializer(typeof(List<ThemeBrushSerializable>));

                // The embedded resource may come back either as a string or as a byte array.
                var obj = Assets.ResourceManager.GetObject(themeName, CultureInfo.InvariantCulture);
                // Each byte becomes one char directly, with no text decoding. A null or any other
                // object type makes the cast throw into the catch below.
                var s = obj as string ?? new string(((byte[]) obj).Select(b => (char) b).ToArray());
                using (var sr = new StringReader(s))
                {
                    var serialized = (List<ThemeBrushSerializable>)xs.Deserialize(sr);
                    var newBrushes = serialized.Select(t => new ThemeBrush
                    {
                        Name = t.Name,
                        Brush = new SolidColorBrush((Color)ColorConverter.ConvertFromString(t.Color))
                    });

                    foreach (var brush in newBrushes)
                    {
                        var resKey = brush.Name.Replace("Base_", "MaterialDesign");
                        if (themesResource.Contains(resKey))
                        {
                            themesResource[resKey] = brush.Brush;
                        }
                    }
                }

                LastUsedTheme = themeName;
            }
            catch (Exception e)
            {
                _logger.Error($"Error loading theme {themeName}: {e}");
                return false;
            }

            return true;
        }

        public void SaveThemeFile(string themeType)
        {
            throw new NotSupportedException();
        }

        public void SaveThemeResources(string themeType)
        {
            throw new NotSupportedException();
        }
    }
}
