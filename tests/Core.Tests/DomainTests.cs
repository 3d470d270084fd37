using System.Collections.Generic;
using System.IO;
using System.Linq;
using GaltaLio.Domain.MemoryMap;
using GaltaLio.Domain.MemoryMap.Parameters.CPX;
using GaltaLio.Domain.MemoryMap.Params.ParamTypes;
using GaltaLio.Domain.Snap;
using GaltaLio.Domain.Snap.Packets;
using GaltaLio.Tcl;
using GaltaLio.Tcl.Domain.Actions;
using GaltaLio.Tcl.Domain.Actions.Types.ZWave;
using GaltaLio.Tcl.Domain.Configuration;
using GaltaLio.Tcl.Domain.Events;
using GaltaLio.Tcl.Domain.Events.Types;
using GaltaLio.Tcl.Domain.MultiData;
using GaltaLio.Tcl.Domain.Rules;
using GaltaLio.Utils.BinaryReadersWriters;
using Xunit;

namespace Core.Tests
{
    public class DomainTests
    {
        [Fact]
        public void MemoryMapParamIsSetAndReadBackAtItsBlockIndex()
        {
            var config = new Config();
            // Zone 10: the first block holds 7 zones (35..41), so it is slot 3 of the second (62..).
            config.SetParam(new CpxInputDelay(10) { Value = 3000 });

            var read = (DwordParam)config.GetParam(new CpxInputDelay(10));
            Assert.Equal(65, read.Index);
            Assert.Equal(3000u, read.Value);
            // The gap before index 65 is filled with empty params, so positions match indexes.
            Assert.Equal(66, config.DwordParams.Count);

            config.SetParam(new CpxInputDelay(10) { Value = 500 });
            Assert.Same(read, config.GetParam(new CpxInputDelay(10)));
            Assert.Equal(500u, read.Value);
        }

        private static byte[] Serialize(SnapPacketBase packet)
        {
            using (var stream = new MemoryStream())
            {
                using (var writer = new BinaryWriterString(stream))
                    packet.Serialize(writer);
                return stream.ToArray();
            }
        }

        private static T ParseReply<T>(T packet, string reply) where T : SnapPacketBase
        {
            using (var reader = new BinaryReaderString(new MemoryStream(System.Text.Encoding.ASCII.GetBytes(reply))))
                packet.Deserialize(reader);
            return packet;
        }

        [Fact]
        public void SnapWritePacketGivesItsLayoutAndParsesTheReply()
        {
            var packet = new SnapPacket_W { Address = 0x1234, Offset = 2, Length = 0x10 };
            Assert.Equal(new byte[] { (byte)'W', 0, 0, 0x12, 0x34, 2, 0, 0x10 }, Serialize(packet));

            Assert.Equal(ChangeMemoryMapResult.Correct, ParseReply(new SnapPacket_W(), "W1").Result);
            Assert.Equal(ChangeMemoryMapResult.AuthorizationError, ParseReply(new SnapPacket_W(), "Wa").Result);
            Assert.Throws<SnapException>(() => ParseReply(new SnapPacket_W(), "X1"));
        }

        [Fact]
        public void SnapLPacketIsChosenByItsCaseSensitiveName()
        {
            var write = new SnapPacket_LW { WritingId = 5, SendingData = "abc" };
            Assert.Equal("LW5:abc", write.SerializeToString());

            Assert.IsType<SnapPacket_Ld>(SnapPacket_L.CreateInstanceFromString("Ld:1"));
            Assert.IsType<SnapPacket_LD>(SnapPacket_L.CreateInstanceFromString("LD:1"));
            var reply = (SnapPacket_LW)SnapPacket_L.CreateInstanceFromString("LW:1");
            reply.DeserializeFromString("LW:1");
            Assert.True(reply.Result);
        }

        [Fact]
        public void TclRuleConvertsToASectorWithScriptAndOffsets()
        {
            var rule = new TclRule
            {
                Name = "Light",
                Events = new List<TclEvent> { new ZoneEvent { Name = "ALARM", Detail = "1" } },
                Actions = new List<TclAction> { new ZWaveActionSwitch { Node = 5, TurnOn = true } }
            };
            var input = new SmartHomeConfigurationInputModel
            {
                Configuration = new SmartHomeConfiguration { Rules = new List<ITclRule> { rule } },
                HashFunction = (data, offset, count) => (uint)data.Length
            };

            var sector = new TclService().Convert(input).Single();

            Assert.Equal(1, sector.Header.SectorIndex);
            Assert.Contains("[in $EVENT {ZONE-ALARM-1}]", sector.Tcl);
            Assert.Contains("zw_switch set 5 ON", sector.Tcl);
            // Header 12 + 3 descriptors of 4; options 52 + one 12-byte event.
            var parts = sector.Header.PartsDesc.ToList();
            Assert.Equal(24, parts[0].FlashOffset);
            Assert.Equal(24 + 64, parts[1].FlashOffset);

            using (var stream = new MemoryStream())
            {
                using (var writer = new BinaryWriter(stream))
                    sector.Serialize(writer);
                Assert.Equal(parts[2].FlashOffset + parts[2].Length, stream.ToArray().Length);
            }
        }

        private static MultiData ConvertRule(TclRule rule)
        {
            var input = new SmartHomeConfigurationInputModel
            {
                Configuration = new SmartHomeConfiguration { Rules = new List<ITclRule> { rule } },
                HashFunction = (data, offset, count) => (uint)data.Length
            };
            return new TclService().Convert(input).Single();
        }

        [Fact]
        public void TimetableTriggerNamesItsDaysAsTheClockFormatsThem()
        {
            var sector = ConvertRule(new TclRule
            {
                Name = "Evening",
                Events = new List<TclEvent>
                {
                    new TimeEvent { Name = "MINUTE_TICK", DaysOfWeek = new List<TclDayOfWeek> { TclDayOfWeek.Friday, TclDayOfWeek.Sunday }, Time = new System.DateTime(2026, 1, 1, 19, 30, 0) }
                },
                Actions = new List<TclAction> { new ZWaveActionSwitch { Node = 5, TurnOn = true } }
            });

            Assert.Contains("[in [clock format $dt -format %a] {Fri Sun}]", sector.Tcl);
        }

        [Fact]
        public void RuleNameLongerThanTheLabelKeepsTheSectorLayout()
        {
            var sector = ConvertRule(new TclRule
            {
                Name = "Garden lights in the evening and at night",
                Events = new List<TclEvent> { new ZoneEvent { Name = "ALARM", Detail = "1" } },
                Actions = new List<TclAction> { new ZWaveActionSwitch { Node = 5, TurnOn = true } }
            });
            var parts = sector.Header.PartsDesc.ToList();

            using (var stream = new MemoryStream())
            {
                using (var writer = new BinaryWriter(stream))
                    sector.Serialize(writer);
                var bytes = stream.ToArray();
                Assert.Equal(parts[2].FlashOffset + parts[2].Length, bytes.Length);
                Assert.Equal(sector.Tcl, System.Text.Encoding.UTF8.GetString(bytes, parts[1].FlashOffset, parts[1].Length));
            }
        }
    }
}
