''' <summary>
''' Holds two enumerations whose values are powers of two, usable as bit flags, except PREPAR3DV5,
''' which is 128 + 1 and so shares FSW's and FSX's bits.
''' </summary>
Public Module NL2000_enums

    Enum PACKAGE_TYPES
        UNKNOWN = 0
        MANUAL = 1
        INSTALLER = 2
        BASE = 4
        AIRPORT = 8
        AIRPORTSMALL = 16
        RESAMPLE = 32
        OTHER = 64
    End Enum

    Public Enum FLIGHT_SIMULATORS
        FSX = 1
        FSXSTEAM = 2
        ESP = 4
        PREPAR3D = 8
        PREPAR3DV2 = 16
        PREPAR3DV3 = 32
        PREPAR3DV4 = 64
        PREPAR3DV5 = 128 + 1
        FSW = 128
    End Enum

End Module
