Imports PribeRex
Imports Xunit

Public Class PolarStoreTests
    ''' <summary>
    ''' The example polar is expected beside the test binaries, in a Polars folder.
    ''' </summary>
    Private Shared ReadOnly Example As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Polars", "example.plr")

    Private Shared Function Loaded() As PolarStore
        Dim p As New PolarStore
        ' Every test that loads the example also checks its shape: 11 angles by 6 wind speeds.
        Assert.Equal("Polar example loaded: 11 angles, 6 wind speeds", p.getPolar(Example))
        Return p
    End Function

    <Fact>
    Public Sub ExamplePolarInterpolatesAcrossWindSpeedAndAngle()
        ' With no boat speed the true wind is the apparent wind: 9 kn at 100 degrees lies
        ' halfway between the 8 and 10 kn columns and the 90 and 110 degree rows.
        Dim p As PolarStore = Loaded()
        p.APWindSpeed = 9
        p.AWDirection = 260
        ' 260 reads back as 100: angles above 180 fold to their mirror, 360 - 260.
        Assert.Equal(100.0F, p.AWDirection)
        Assert.Equal(6.625, p.TargetSpeed, 4)
    End Sub

    <Fact>
    Public Sub TargetUsesTrueWindAndSpeedMult()
        ' 5 m/s apparent at 60 degrees with 3 m/s boat speed is 4.359 m/s (8.47 kn) true at
        ' 96.59 degrees; the target comes back in m/s.
        Dim p As PolarStore = Loaded()
        p.SpeedMult = 1.944
        p.APWindSpeed = 5
        p.AWDirection = 60
        p.BoatSpeed = 3
        ' Checked to three places, since the true wind worked in the comment above is itself
        ' rounded.
        Assert.Equal(3.3402, p.TargetSpeed, 3)
    End Sub

    <Fact>
    Public Sub WindOutsideTheColumnsScalesDownOrHolds()
        Dim p As PolarStore = Loaded()
        p.AWDirection = 90
        p.APWindSpeed = 3
        ' 3 kn lies below the columns and scales the target down; 25 kn lies above them and holds
        ' the value of the top column.
        Assert.Equal(2.8, p.TargetSpeed, 4)
        p.APWindSpeed = 25
        Assert.Equal(7.8, p.TargetSpeed, 4)
    End Sub

    <Fact>
    Public Sub NoPolarOrAngleOutsideTheTableGivesZero()
        Dim p As New PolarStore With {.APWindSpeed = 10}
        p.AWDirection = 90
        ' With no table loaded, any wind gives 0.
        Assert.Equal(0.0F, p.TargetSpeed)
        p = Loaded()
        p.APWindSpeed = 10
        ' 30 degrees lies before the table's first angle row, so the target is 0, not
        ' extrapolated.
        p.AWDirection = 30
        Assert.Equal(0.0F, p.TargetSpeed)
    End Sub

    <Fact>
    Public Sub MissingOrBadFileKeepsTheOldTable()
        Dim p As PolarStore = Loaded()
        p.APWindSpeed = 10
        p.AWDirection = 90
        ' Only the first 23 characters are compared, so the platform's exception text after the
        ' colon does not matter.
        Assert.Equal("Polar none not loaded: ", Left(p.getPolar(IO.Path.Combine(IO.Path.GetTempPath(), "none.plr")), 23))
        Dim bad As String = IO.Path.Combine(IO.Path.GetTempPath(), "bad.plr")
        Try
            ' Each bad file's header names two speeds, 6 and 8; a row with one speed is rejected.
            IO.File.WriteAllText(bad, "6 8" & vbLf & "40 4.2" & vbLf)
            Assert.Equal("Polar bad not loaded: line 2 needs an angle and 2 speeds", p.getPolar(bad))
            IO.File.WriteAllText(bad, "6 8" & vbLf & "40 4.2 x" & vbLf)
            Assert.Equal("Polar bad not loaded: line 2 holds 'x'", p.getPolar(bad))
            IO.File.WriteAllText(bad, "6 8" & vbLf & "90 4 5" & vbLf & "40 4 5" & vbLf)
            Assert.Equal("Polar bad not loaded: angles must rise", p.getPolar(bad))
            ' A header with no rows under it is also refused.
            IO.File.WriteAllText(bad, "TWA\TWS 6 8" & vbLf)
            Assert.Equal("Polar bad not loaded: no table", p.getPolar(bad))
        Finally
            IO.File.Delete(bad)
        End Try
        ' After four failed loads, 10 kn at 90 degrees still gives the example table's 6.9, so a
        ' failed load never replaces the old table.
        Assert.Equal(6.9, p.TargetSpeed, 4)
    End Sub
End Class
