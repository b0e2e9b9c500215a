''' <summary>
''' Gives the great-circle distance by the spherical law of cosines, clamping the cosine to [-1, 1]
''' so that Acos stays in range. Each degree of arc counts as 60 × 1.1515 statute miles. The unit
''' letter is compared case-insensitively: "K" gives kilometres, "N" gives nautical miles, and
''' anything else gives miles.
''' </summary>
Module LatLong

    Public Function distance(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double, ByVal unit As String) As Double

        Dim theta = lon1 - lon2

        Dim dist = Math.Sin(priberex.SCommonStuff.Radians(lat1)) * Math.Sin(priberex.SCommonStuff.Radians(lat2)) + Math.Cos(priberex.SCommonStuff.Radians(lat1)) * Math.Cos(priberex.SCommonStuff.Radians(lat2)) * Math.Cos(priberex.SCommonStuff.Radians(theta))

        If dist > 1 Then dist = 1
        If dist < -1 Then dist = -1

        dist = Math.Acos(dist)

        dist = priberex.SCommonStuff.Degrees(dist)

        dist = dist * 60 * 1.1515

        Select Case UCase(unit)

            Case "K"   '  Kilometers
                dist = dist * 1.609344
            Case "N"   '  Nautical Miles
                dist = dist * 0.8684
        End Select

        Return dist

    End Function

End Module
