' Lists profile choices as the Byte values 0 to 3, where _0 with the text "..." is also the value
' of an unset field.
Imports System.ComponentModel

Namespace Protocol


#Region " MPRM Patch ENUM "

    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum MPRMProfile As Byte
        <Description("...")> _0
        <Description("DMX/RDM Booster 1-12")> _booster
        <Description("Network node 12out")> _networknode12out
        <Description("DMX to network 13in")> _dmx2network13in
    End Enum

#End Region

End Namespace
