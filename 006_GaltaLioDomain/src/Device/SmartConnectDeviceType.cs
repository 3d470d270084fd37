/*
 * Numbers panel kinds as 16-bit values. The high byte is shared by each CPM_ group and the low
 * byte picks a model, e.g. CPM_DSC_16xx = 0x0160 sits in group 0x01. Masking with 0xFF00 yields
 * the group's base member, as in 0x0160 & 0xFF00 = 0x0100 = CPM_DSC. CPM_NOT_CONNECTED is 0.
 */
using System.ComponentModel;

namespace GaltaLio.Domain.Device
{
    public enum SmartConnectDeviceType
    {
        [Description("None")]
        CPM_NOT_CONNECTED = 0x0000,
        /// <summary>
        /// Group base members end in 00 and carry no Description, unlike the models listed under
        /// them.
        /// </summary>
        CPM_DSC = 0x0100,
        [Description("DSC 50xx")]
        CPM_DSC_50xx = 0x0110,
        [Description("DSC 14xx")]
        CPM_DSC_14xx = 0x0140,
        [Description("DSC 15xx")]
        CPM_DSC_15xx = 0x0150,
        [Description("DSC 16xx")]
        CPM_DSC_16xx = 0x0160,
        [Description("DSC 18xx")]
        CPM_DSC_18xx = 0x0180,
        [Description("DSC 5xx")]
        CPM_DSC_5xx = 0x0190,
        CPM_PARADOX = 0x0200,
        [Description("Paradox Spectra")]
        CPM_PARADOX_SPECTRA = 0x0210,
        [Description("Paradox Magellan")]
        CPM_PARADOX_MAGELLAN = 0x0220,
        [Description("Paradox Digiplex EVO")]
        CPM_PARADOX_EVO = 0x0230,
        [Description("Paradox Spectra+")]
        CPM_PARADOX_SPECTRA_PLUS = 0x0240,
        [Description("Paradox Magellan+")]
        CPM_PARADOX_MAGELLAN_PLUS = 0x0250,
        CPM_HONEY = 0x0300,
        /// <summary>
        /// Low bytes here echo the model digits read as hex, 0x15 for 15xx and 0x48 for 48xx. The
        /// exception is 128xx, which takes 0x80, since 0x128 does not fit in a byte.
        /// </summary>
        [Description("Honeywell Vista 15xx")]
        CPM_HONEY_V15xx = 0x0315,
        [Description("Honeywell Vista 20xx")]
        CPM_HONEY_V20xx = 0x0320,
        [Description("Honeywell Vista 21xx")]
        CPM_HONEY_V21xx = 0x0321,
        [Description("Honeywell Vista 25xx")]
        CPM_HONEY_V25xx = 0x0325,
        [Description("Honeywell Vista 41xx")]
        CPM_HONEY_V41xx = 0x0341,
        [Description("Honeywell Vista 48xx")]
        CPM_HONEY_V48xx = 0x0348,
        [Description("Honeywell Vista 50xx")]
        CPM_HONEY_V50xx = 0x0350,
        [Description("Honeywell Vista 128xx")]
        CPM_HONEY_V128xx = 0x0380,
        /// <summary>
        /// 0x400 equals 0x0400; only the written form differs from the other base members.
        /// </summary>
        CPM_SECOLINK = 0x400,
        [Description("Secolink PAS808")]
        CPM_SECOLINK_PAS808 = 0x0408,
        [Description("Secolink PAS832")]
        CPM_SECOLINK_PAS832 = 0x0432,
        [Description("Secolink P64")]
        CPM_SECOLINK_P64 = 0x0464,

        // Members that no name above stands for.
        UnipdN34 = 0x0501,
        /// <summary>
        /// The block from UnipdN34 = 0x0501 to 0x0511 has no base member at 0x0500 and no
        /// Description. Masking any of its values with 0xFF00 therefore gives 0x0500, which no
        /// member holds.
        /// </summary>
        UnisatMod = 0x0502,
        Modulo = 0x0503,
        UnifaksSchuwakowa = 0x0504,
        Unik = 0x0505,
        UnikBis = 0x0506,
        Sigma20 = 0x0507,
        Sigma20R = 0x0508,
        Sigma18 = 0x0509,
        Sigma18Pt6004f = 0x050A,
        Sigma20Pt6004f = 0x050B,
        ApoloSygmux = 0x050C,
        Vista120EBitWiegand = 0x050D,
        Vista120ERsid = 0x050E,
        Vista120EDallas = 0x050F,
        VistaE140ManchesterBitu = 0x0510,
        Dgp848RE = 0x0511
    }
}
