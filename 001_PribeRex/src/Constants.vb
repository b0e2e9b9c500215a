''' <summary>
''' Bit flags for selecting instruments: each constant is a distinct power of two from &amp;H1 to
''' &amp;H10000000, so several can be combined with Or into one UInteger mask and each tested with
''' And.
''' </summary>
Module Constants

    'IntegratedSelector Constants
    Public Const IS_Compass As UInteger = &H1
    Public Const IS_Depth As UInteger = &H2
    Public Const IS_Speed As UInteger = &H4
    Public Const IS_Wind As UInteger = &H8
    Public Const IS_Polar As UInteger = &H10
    Public Const IS_Current As UInteger = &H20
    Public Const IS_STW As UInteger = &H40
    Public Const IS_SOG As UInteger = &H80
    Public Const IS_COG As UInteger = &H100
    Public Const IS_AWA As UInteger = &H200
    Public Const IS_AWS As UInteger = &H400
    Public Const IS_TWA As UInteger = &H800
    Public Const IS_TWS As UInteger = &H1000
    Public Const IS_VMGwind As UInteger = &H2000
    Public Const IS_VMGtoWP As UInteger = &H4000
    Public Const IS_DTH As UInteger = &H8000
    Public Const IS_DTW As UInteger = &H10000
    Public Const IS_DepthDigital As UInteger = &H20000
    Public Const IS_Eff As UInteger = &H40000
    Public Const IS_WaterTemp As UInteger = &H80000
    Public Const IS_AirTemp As UInteger = &H100000
    Public Const IS_Heel As UInteger = &H200000
    Public Const IS_Bar As UInteger = &H400000
    Public Const IS_HeadingComp As UInteger = &H800000
    Public Const IS_HDG As UInteger = &H1000000
    Public Const IS_Gauge As UInteger = &H2000000
    Public Const IS_Battery As UInteger = &H4000000
    Public Const IS_Tach As UInteger = &H8000000
    Public Const IS_Warning As UInteger = &H10000000
    ''' <summary>
    ''' 4294967295 has all 32 bits set, so a mask of IS_ALL tests true against every flag above.
    ''' </summary>
    Public Const IS_ALL As UInteger = 4294967295

End Module
