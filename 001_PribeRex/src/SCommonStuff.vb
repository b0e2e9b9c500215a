''' <summary>
''' Plain unit conversions shared by the gauges, the NMEA 2000 decoders and the NMEA 0183 builders.
''' NMEA 2000 carries angles in radians and speeds in m/s.
''' </summary>
Public Module SCommonStuff

    Public Function Degrees(ByVal rad As Double) As Double
        Return rad * 180.0 / Math.PI
    End Function

    Public Function Radians(ByVal deg As Double) As Double
        Return deg * Math.PI / 180.0
    End Function

    ''' <summary>
    ''' Takes radians and returns degrees folded into 0 to 360, so -0.1 rad gives about 354.3.
    ''' </summary>
    Public Function DegreesTo360(ByVal rad As Double) As Double
        Dim d As Double = Degrees(rad) Mod 360.0
        If d < 0 Then d = d + 360.0
        Return d
    End Function

    Public Function KnotsFromMS(ByVal ms As Double) As Double
        Return ms * 3600.0 / 1852.0
    End Function

    Public Function MSFromKnots(ByVal knots As Double) As Double
        Return knots * 1852.0 / 3600.0
    End Function

    Public Function KMHperMS(ByVal ms As Double) As Double
        Return ms * 3.6
    End Function

    Public Function CelsiusFromK(ByVal kelvin As Double) As Double
        Return kelvin - 273.15
    End Function

End Module
