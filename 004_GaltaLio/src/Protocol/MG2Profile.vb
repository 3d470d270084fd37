' Lists profile choices 0 to 3; unlike MG1Profile, value 1 is a 2in6 merger and value 3 is an
' 8-input DMX-to-Network profile.
Imports System.ComponentModel

Namespace Protocol


#Region " MG01.2 Patch "

    <Flags()>
    <TypeConverter(GetType(EnumDescriptionConverter))>
    Public Enum MG2Profile As Byte
        <Description("...")> _0
        <Description("DMX-Merger 2in6")> _merger
        <Description("Network Node 8out")> _networknode8out
        <Description("DMX-to-Network 8in")> _dmx2network8in
    End Enum

#End Region

End Namespace
