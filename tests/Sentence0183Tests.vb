Imports System.Text.RegularExpressions
Imports DorveTix
Imports QuavaNix
Imports Xunit

Public Class Sentence0183Tests
    ''' <summary>
    ''' Test inputs are written in degrees and converted here, so each expected field can be checked
    ''' against a plain degree figure.
    ''' </summary>
    Private Shared Function Rad(deg As Double) As Double
        Return PribeRex.SCommonStuff.Radians(deg)
    End Function

    <Fact>
    Public Sub SentencesFromAllDataHaveRightFieldsAndChecksums()
        Dim d As New AllData
        ' A relative wind angle of -30 degrees is expected in MWV as 330.0 (360 - 30), with 10
        ' knots converted to m/s and back to 10.0 N.
        d.MyWind.CorrectAngle = Rad(-30)
        d.MyWind.Speed = PribeRex.SCommonStuff.MSFromKnots(10)
        d.MyHeading.CorrectHDG = Rad(350)
        d.MyHeading.Variation = Rad(14)
        ' A deviation of -2 degrees shows in HDG as 2.0,W and a variation of 14 as 14.0,E, so the
        ' sign becomes the direction letter.
        d.MyHeading.deviation = Rad(-2)
        ' 5 knots is expected in VHW both as 5.0 N and as 9.3 K (5 × 1.852 = 9.26 km/h).
        d.MyBoatSpeed.CorrectedSpeed = PribeRex.SCommonStuff.MSFromKnots(5)
        ' A water temperature of 293.15 K is expected in MTW as 20.0 C (293.15 - 273.15).
        d.MyEnviron.Water = 293.15
        ' The depth of 11.02 is written with one decimal as 11.0, and the offset keeps its minus
        ' sign.
        d.MyDepth.depth = 11.02
        d.MyDepth.offset = -0.5

        ' Each expected checksum is the XOR of the characters between $ and *, written as two hex
        ' digits; for AddChecksum below, A (0x41) xor B (0x42) gives 03.
        Assert.Equal("$IIMWV,330.0,R,10.0,N,A*0C", Make0183.MWV0183(d))
        ' True heading 350 + 14 wraps to 4.
        Assert.Equal("$VWVHW,4.0,T,350.0,M,5.0,N,9.3,K*59", Make0183.VHW0183(d))
        Assert.Equal("$IIMTW,20.0,C*11", Make0183.MTW0183(d))
        Assert.Equal("$SDDPT,11.0,-0.5*4F", Make0183.DPT0183(d))
        ' HDM carries the corrected heading of 350 as magnetic, with no variation added.
        Assert.Equal("$HCHDM,350.0,M*2F", Make0183.HDM0183(d))
        Assert.Equal("$HCHDG,350.0,2.0,W,14.0,E*61", Make0183.HDG0183(d))
        ' An existing "$" prefix and checksum are dropped and recomputed.
        Assert.Equal("$AB*03", Make0183.AddChecksum("xx$AB*FF"))
    End Sub

    <Fact>
    Public Sub PositionSentencesPadDegreesAndTimeAndUseUtcDate()
        ' A latitude of 5.25 is expected as 0515.00000,N (5 degrees, 0.25 × 60 = 15 minutes), and
        ' a longitude of -3.5 as 00330.00000,W, with the degrees padded to three digits.
        Dim ll As New PGNcommon.GPSLL With {.latitude = 5.25, .longitude = -3.5}
        Dim course As New PGNcommon.GPSCourse With {.COG = Rad(30), .SOG = PribeRex.SCommonStuff.MSFromKnots(10), .Ref = 1}
        Dim var As New PGNcommon.MagVar With {.Variation = Rad(15)}
        ' The current TZ is saved so the Finally block can restore it for later tests.
        Dim savedTz = Environment.GetEnvironmentVariable("TZ")
        ' A local zone whose date differs from the UTC date now, so a local date would show.
        Environment.SetEnvironmentVariable("TZ", If(Date.UtcNow.Hour >= 12, "Pacific/Kiritimati", "Etc/GMT+12"))
        ' Clearing the cache makes TimeZoneInfo read TZ again. Kiritimati is UTC+14 and Etc/GMT+12
        ' is UTC-12, so after 12:00 UTC the local date is a day ahead, and before 12:00 UTC it is
        ' a day behind.
        TimeZoneInfo.ClearCachedData()
        Try
            Dim gll As String = Make0183.GLL0183(ll)
            ' -37.5 and 145.25 are expected as 3730.00000,S and 14515.00000,E.
            Dim rmc As String = Make0183.RMC0183(Date.UtcNow, New PGNcommon.GPSLL With {.latitude = -37.5, .longitude = 145.25}, course, var)
            Dim utcDate = Date.UtcNow.ToString("ddMMyy")
            Assert.Matches("^\$GPGLL,0515\.00000,N,00330\.00000,W,\d{6}\.\d{3},A\*[0-9A-F]{2}$", gll)
            Assert.True(ChecksumOk(gll), gll)
            ' COG 30 with Ref 1 adds the variation of 15.
            Dim m = Regex.Match(rmc, "^\$GPRMC,\d{6}\.\d{3},A,3730\.00000,S,14515\.00000,E,10\.0,45\.0,(\d{6}),15\.00,E\*[0-9A-F]{2}$")
            Assert.True(m.Success, rmc)
            ' The date field must equal the UTC date, not the shifted local date.
            Assert.Equal(utcDate, m.Groups(1).Value)
            Assert.True(ChecksumOk(rmc), rmc)
        Finally
            Environment.SetEnvironmentVariable("TZ", savedTz)
            TimeZoneInfo.ClearCachedData()
        End Try
    End Sub

    <Fact>
    Public Sub ApbSentenceLandsInS2Data()
        ' An XTE of 0.10 in unit N is 185.2 m (0.1 × 1852); the R side keeps it positive, and the
        ' bearing type M sets BearingMag to 1.
        Make0183.Decode0183("$GPAPB,A,A,0.10,R,N,V,V,010,M,DEST,012,M,011,M*0B")
        ' S2Data is shared, so each check reads whatever the latest decode stored.
        With Make0183.S2Data
            Assert.Equal(185.2, .MyXTE.XTE, 3)
            Assert.Equal(1, .MyNavData.BearingMag)
            Assert.Equal(1UI, .MyNavData.WPID)
            Assert.Equal("DEST", .MyNavData.WPName)
            Assert.Equal(Rad(12), .MyNavData.BPTD, 5)
            ' The waypoint PGN the bridge sends from this data encodes whole.
            Assert.Equal(34, MakePGN.Make129284(.MyNavData).Length)
        End With
    End Sub

    <Fact>
    Public Sub ApbBranchesForSideUnitsAndEmptyFields()
        ' No checksum is present here and the sentence still decodes. 0.5 in unit K is 500 m, side
        ' L makes it negative, bearing type T gives BearingMag 0, and empty waypoint fields give
        ' WPID 0, an empty name and BPTD -1.
        Make0183.Decode0183("$GPAPB,A,A,0.5,L,K,V,V,010,T,,,M,011,M")
        With Make0183.S2Data
            Assert.Equal(-500, .MyXTE.XTE, 3)
            Assert.Equal(0, .MyNavData.BearingMag)
            Assert.Equal(0UI, .MyNavData.WPID)
            Assert.Equal("", .MyNavData.WPName)
            Assert.Equal(-1, .MyNavData.BPTD)
            ' The timestamp is kept to show that an empty XTE field does not refresh it.
            Dim xteTime = .MyXTE.Timestamp
            ' An empty XTE field stores 1000000 and keeps the XTE timestamp.
            Make0183.Decode0183("$GPAPB,A,A,,,N,V,V,010,M,DEST,012,M,011,M")
            Assert.Equal(1000000, .MyXTE.XTE)
            Assert.Equal(xteTime, .MyXTE.Timestamp)
            ' Not an APB, or too short: nothing changes.
            Make0183.Decode0183("$GPRMB,A,A,0.9,R,N")
            Make0183.Decode0183("$GPAPB,A,A,0.9,R,N")
            ' XTE is still 1000000 from the previous decode, so neither rejected sentence wrote to
            ' it.
            Assert.Equal(1000000, .MyXTE.XTE)
        End With
    End Sub
End Class
