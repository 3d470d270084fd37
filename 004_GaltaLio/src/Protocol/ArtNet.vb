' Defines the numeric codes of the Art-Net packet layer. OpCodes gives each Art-Net operation its
' 16-bit opcode. Packet gives a 0-based index to each recognised packet kind, followed by packet
' classification results. ParameterTypus lists four parameter kinds with the implicit values 0 to
' 3.
Namespace Protocol
    Public Enum ParameterTypus
        [Break]
        MAB
        MBB
        MBSL
    End Enum

    ''' <summary>
    ''' Every value is explicit, so member order carries no meaning: OpDiagData (&amp;H2300) is
    ''' listed after the &amp;H7000 entry, and the block from &amp;H4C51 to &amp;H4C5B has no member
    ''' at &amp;H4C5A.
    ''' </summary>
    Public Enum OpCodes
        OpPoll = &H2000
        OpPollReply = &H2100
        OpPollFpReply = &H2200
        OpDALDARELPoll = &H4C51
        OpDALDARELPollReply = &H4C52
        ' Writing
        OPLSSProg = &H4C53
        OpDALDARELState = &H4C54
        OpLSSRCReply = &H4C55
        OpLSSRCProg = &H4C56
        OpDALDARELDimReply = &H4C57
        OpDALDARELDimProg = &H4C58
        OpLSSMPRMReply = &H4C59
        OpDALDARELPatchReply = &H4C5B

        OpOutput = &H5000
        OpAddress = &H6000
        OpInput = &H7000
        OpDiagData = &H2300
        ' RDM
        OpTodRequest = &H8000
        OpTodData = &H8100
        OpTodControl = &H8200
        OpRdm = &H8300
        OpRdmSub = &H8400

        ' Streaming Media
        OpMedia = &H9000
        OpMediaPatch = &H9100
        OpMediaControl = &H9200
        OpMediaControlReply = &H9300
        OpTimeSync = &H9800
        ' Triggering
        OpTrigger = &H9900

        OpDirectory = &H9A00
        OpDirectoryReply = &H9B00

        ' Video
        OpVideoSetup = &HA010
        OpVideoPalette = &HA020
        OpVideoData = &HA040

        OpMacMaster = &HF000
        OpMacSlave = &HF100

        ' Firmware
        OpFirmwareMaster = &HF200
        OpFirmwareReply = &HF300
        OpFileTnMaster = &HF400
        OpFileFnMaster = &HF500
        OpFileFnReply = &HF600

        OpIpProg = &HF800
        OpIpProgReply = &HF900

    End Enum

    ''' <summary>
    ''' Being Friend, this type is visible only inside its own assembly. Values count up from 0 in
    ''' declaration order, so PkOpPoll is 0 and PkOpRdmDraft is 30. Inserting a member shifts every
    ''' value after it.
    ''' </summary>
    Friend Enum Packet
        PkOpPoll = 0
        PkOpPollReply
        PkOpPollFpReply
        PkOpOutput
        PkOpAddress
        PkOpInput
        PkOpTodRequest
        PkOpTodData
        PkOpTodControl
        PkOpMedia
        PkOpMediaPatch
        PkOpMediaControl
        PkOpMediaControlReply
        PkOpTimeSync
        PkOpTrigger
        PkOpDirectory
        PkOpDirectoryReply
        PkOpVideoSetup
        PkOpVideoPalette
        PkOpVideoData
        PkOpFirmwareMaster
        PkOpFirmwareReply
        PkOpFileTnMaster
        PkOpFileFnMaster
        PkOpFileFnReply
        PkOpIpProg
        PkOpIpProgReply
        PkOpRdm
        PkOpRdmSub
        PkOpRdmStd
        PkOpRdmDraft
        ' sentinel for "is it an error"
        PkErrorStart
        PkOpRdmBadDec
        ' packet not UDP
        PkPacketNotUdp
        PkPacketNotArtNet
        PkPacketNotIpV4
        PkPacketLimBroad
        PkPacketNetIdMismatch
        PkPacketUnicastArtDmx
        ' invalid length
        PkPacketTooLong
        PkPacketUnknownOpCode
        PkPacketBadSourceUdp
        PkPacketBadDestUdp
        PkPacketBadChecksumUdp
        ''' <summary>
        ''' PkMax is 44, one past the last error kind, so it equals the number of members before it.
        ''' </summary>
        PkMax
    End Enum
End Namespace
