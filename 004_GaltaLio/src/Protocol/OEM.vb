' Names OEM codes as an Integer enum with explicit hexadecimal values, listed out of numeric
' order. Every value fits in 16 bits, from &H0 up to OemGlobal at &HFFFF.
Namespace Protocol
    Public Enum OEM
        OemDaldarelTool = &H0
        OemUnknownOrNotRegistred = &HFF
        OemDaldarelMasterGate = &H472
        OemDaldarelRailController = &H473
        OemMasterSwitch = &H850
        OemMasterPort = &H851
        OemMasterPortPs = &H852
        OemMasterDmxV = &H853
        OemDALDARELPowerDim = &H475
        OemMasterPortRM = &HF40
        OemMasterPortILC = &H854
        PriviraLichtsteuerungen = &HF41
        JALDABEX = &HF42
        GarraRa = &HF43
        TITAN = &HF44
        AlvibexAlvibex_G2 = &HF45
        Landavex = &HF46
        OemGlobal = &HFFFF
    End Enum

End Namespace
