using GaltaLio.Utils.JsonConverters;
using Newtonsoft.Json;
using Xunit;

namespace Core.Tests
{
    public class ConcreteTypeConverterTests
    {
        [JsonConverter(typeof(ConcreteTypeConverter<INamed, Named>))]
        public interface INamed { string Name { get; set; } }

        public class Named : INamed { public string Name { get; set; } }

        public class Holder { public INamed Item { get; set; } }

        [Fact]
        public void InterfaceIsReadAsConcreteTypeAndWrittenPlainly()
        {
            var json = JsonConvert.SerializeObject(new Holder { Item = new Named { Name = "Scene 1" } });
            Assert.Equal("{\"Item\":{\"Name\":\"Scene 1\"}}", json);
            var back = JsonConvert.DeserializeObject<Holder>(json);
            Assert.IsType<Named>(back.Item);
            Assert.Equal("Scene 1", back.Item.Name);
            Assert.Null(JsonConvert.DeserializeObject<Holder>("{\"Item\":null}").Item);
        }
    }
}
