Public Module Constants

    ''' <summary>
    ''' Tanks use 0-15 and batteries 100-115. Engine values step by ten from 20, with port at the
    ''' base and starboard one above, e.g. OilTempStbd = 21. A member without an explicit value
    ''' takes the next number, so keep each block inside its range.
    ''' </summary>
    Public Enum GSource As UInteger
        Tank1 = 0
        Tank2
        Tank3
        Tank4
        Tank5
        Tank6
        Tank7
        Tank8
        Tank9
        Tank10
        Tank11
        Tank12
        Tank13
        Tank14
        Tank15
        Tank16

        OilTempPort = 20         '  24-27  OIL_TEMP_DELETED temperature delivered in degrees K with 0.1 degree resolution.
        OilTempStbd             '  Primary Oil Temperature
        OilPressPort = 30        '  28-31  OIL_PRESSURE_DELETED measured in pascals and scaled by 100 to provide a resolution of 10Hz rather than 1Hz. 
        OilPressStbd
        CoolTempPort = 40        '  32-35  COOLANT_TEMPERATURE_DELETED delivered in degrees K with 0.1 degree resolution. 
        CoolTempStbd
        BoostPort = 50        '  36-39  MANIFOLD_PRESSURE_DELETED in pascals. Positive gauge readings are represented in the range 0 to 2^31-1.  Negative gauge readings are represented in the range -2^31 (absolute) to -1.
        BoostStbd
        PctLoadPort = 60        ' ENGINE_LOAD occupies octets 40-43. It represents the percent load of the engine relative to what appears to be the WOT load for the engine at the prevailing RPM. The data traffic was taken on an engine running at a setting of 90% RPM with a ~30% load. Scaling is 100*(2^-31). The idle measurement was taken at 600 RPM with a load of 0.20%.
        PctLoadStbd
        EngVoltsPort = 70        ' ENGINE_VOLTAGE occupies octets 44-47. It represents the potential between the engine ground and the engine negative post in millivolts.  The idle scan was taken with the engine misfired, which in effected the alternator output.
        EngVoltsStbd
        TiltPort = 80
        tiltstbd

        ''' <summary>
        ''' Bat1 = 100 through Bat16 = 115.
        ''' </summary>
        Bat1 = 100        '  0-99 tank readings
        Bat2
        Bat3
        Bat4
        Bat5
        Bat6
        Bat7
        Bat8
        Bat9
        Bat10
        Bat11
        Bat12
        Bat13
        Bat14
        Bat15
        Bat16

    End Enum

    ''' <summary>
    ''' Each screen flag is a single bit, so flags combine with Or and are tested with And. For
    ''' example, IS_Depth Or IS_Wind = 10. IS_Warning is 2^28, so 2^29 is the next unused bit.
    ''' </summary>
    Public Const IS_Compass As UInteger = 1

    Public Const IS_Depth As UInteger = 2
    Public Const IS_Speed As UInteger = 4
    Public Const IS_Wind As UInteger = 8
    Public Const IS_Polar As UInteger = 16

    Public Const IS_Current As UInteger = 32
    Public Const IS_STW As UInteger = 64
    Public Const IS_SOG As UInteger = 128
    Public Const IS_COG As UInteger = 256
    Public Const IS_AWA As UInteger = 512
    Public Const IS_AWS As UInteger = 1024
    Public Const IS_TWA As UInteger = 2048
    Public Const IS_TWS As UInteger = 4096
    Public Const IS_VMGwind As UInteger = 8192
    Public Const IS_VMGtoWP As UInteger = 16384   '2^14
    Public Const IS_DTH As UInteger = 32768
    Public Const IS_DTW As UInteger = 65536                         '2^16
    Public Const IS_DepthDigital As UInteger = 131072  '2^17
    Public Const IS_Eff As UInteger = 262144  '2^18
    Public Const IS_WaterTemp As UInteger = 524288
    Public Const IS_AirTemp As UInteger = 1048576
    Public Const IS_Heel As UInteger = 2097152
    Public Const IS_Bar As UInteger = 4194304
    Public Const IS_HeadingComp As UInteger = 8388608
    Public Const IS_HDG As UInteger = 16777216
    Public Const IS_Gauge As UInteger = 33554432

    Public Const IS_Battery As UInteger = 67108864
    Public Const IS_Tach As UInteger = 134217728
    Public Const IS_Warning As UInteger = 268435456

    ''' <summary>
    ''' 2^32 - 1, with all 32 bits set, so every flag tests true, including bits 29-31.
    ''' </summary>
    Public Const IS_ALL As UInteger = 4294967295UI

End Module
