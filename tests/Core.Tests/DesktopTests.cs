using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Xml.Serialization;
using BrabeTia.Desktop.Models;
using BrabeTia.Desktop.Services;
using GaltaLio.Domain.Connection;
using GaltaLio.Models;
using GaltaLio.Resources;
using VALNOTEC.Config.Two.Core.Models;
using VALNOTEC.Config.Two.Desktop.Models;
using VALNOTEC.Config.Two.Desktop.Services;
using Xunit;

namespace Core.Tests
{
    // These set the process's application data folder, so they run one after another.
    [Collection("Application data")]
    public class DesktopTests
    {
        [Fact]
        public void ApplicationSettingsAreSavedToSettingsSetAndReadAtTheNextStart()
        {
            ServersTests.Settings();
            var settings = new HeadlessSettings();
            var config = (AppConfigurationDesktop)settings.GetConfiguration();
            config.LanguageShortcut = "pl-PL";
            config.Theme = ThemeColor.Light;
            config.ConnectionType = ConnectionType.OsmServer;
            config.OsmConnections.Add(new OsmConnection { IP = "127.0.0.1", Port = "7001", AnalyzerName = "tester" });
            settings.SetSkipVersion("2.0.0.0");
            settings.SaveConfiguration();

            var next = (AppConfigurationDesktop)new HeadlessSettings().GetConfiguration();

            Assert.Equal("pl-PL", next.LanguageShortcut);
            Assert.Equal(ThemeColor.Light, next.Theme);
            Assert.Equal(ConnectionType.OsmServer, next.ConnectionType);
            Assert.Equal("127.0.0.1:7001", next.OsmConnections.Select(c => c.IP + ":" + c.Port).Single());
            Assert.Equal("2.0.0.0", next.SkipVersion);
        }

        [Fact]
        public void ThemeFileShippedWithTheProgramIsWrittenAndReadBackByTheEditorsFormat()
        {
            // The theme editor and ThemeService share one file format: a list of name/colour pairs.
            var serializer = new XmlSerializer(typeof(List<ThemeBrushSerializable>));
            var shipped = Path.Combine(Path.GetDirectoryName(typeof(DesktopTests).Assembly.Location), "Assets", "Themes", "Dark.xml");
            List<ThemeBrushSerializable> theme;
            using (var file = File.OpenRead(shipped))
                theme = (List<ThemeBrushSerializable>)serializer.Deserialize(file);
            var saved = Path.Combine(Directory.CreateTempSubdirectory().FullName, "mine.xml");

            using (var file = File.Create(saved))
                serializer.Serialize(file, theme);
            List<ThemeBrushSerializable> read;
            using (var file = File.OpenRead(saved))
                read = (List<ThemeBrushSerializable>)serializer.Deserialize(file);

            Assert.Contains(theme, t => t.Name == "Base_Primary");
            Assert.Equal(theme.Select(t => t.Name + t.Color), read.Select(t => t.Name + t.Color));
        }
    }
}
