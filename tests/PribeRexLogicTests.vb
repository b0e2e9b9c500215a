Imports PribeRex
Imports Xunit

' Plain logic of PribeRex that runs under Mono: no test touches a WPF type or module Activate.
Public Class CommonMathTests
    <Fact>
    Public Sub CalcTrueWindOnTheBeamFoldsPortAndPassesDeadAstern()
        Dim tws, twa, vmg As Double
        common.CalcTrueWind(10, 90, 5, tws, twa, vmg)
        Assert.Equal(11.18, tws, 2)
        Assert.Equal(116.57, twa, 2)
        Assert.Equal(-2.24, vmg, 2)
        ' Port side is worked as starboard and mirrored back.
        common.CalcTrueWind(10, 270, 5, tws, twa, vmg)
        Assert.Equal(243.43, twa, 2)
        ' Within 1 degree of dead astern the apparent angle passes through.
        common.CalcTrueWind(10, 179.5, 5, tws, twa, vmg)
        Assert.Equal(179.5, twa, 6)
    End Sub

    <Fact>
    Public Sub PolarToRectAndBackCoverEveryQuadrant()
        Dim x, y As Double
        common.PolarToRect(2, 0, x, y)
        Assert.Equal(0.0, x, 9)
        Assert.Equal(2.0, y, 9)
        For Each bearing As Double In {45.0, 135.0, 225.0, 315.0}
            common.PolarToRect(3, bearing, x, y)
            Assert.Equal(bearing, common.PolarAngfromRect(x, y), 9)
        Next
        ' On the x axis the bearing comes from the sign of x alone.
        Assert.Equal(90.0, common.PolarAngfromRect(1, 0))
        Assert.Equal(270.0, common.PolarAngfromRect(-1, 0))
        Assert.Equal(0.0, common.PolarAngfromRect(0, 0))
        ' Due south and due north lie on the y axis.
        Assert.Equal(180.0, common.PolarAngfromRect(0, -1))
        Assert.Equal(0.0, common.PolarAngfromRect(0, 1))
    End Sub

    <Fact>
    Public Sub FluidNameFollowsTanktypeAndGivesNAOutside()
        Assert.Equal("Fuel", common.FluidName(common.Tanktype.FlFuel))
        Assert.Equal("Live Well", common.FluidName(common.Tanktype.FlFishWell))
        Assert.Equal("Holding", common.FluidName(common.Tanktype.FlSewage))
        Assert.Equal("NA", common.FluidName(6))
        Assert.Equal("NA", common.FluidName(-1))
    End Sub

    <Fact>
    Public Sub SCommonStuffConversions()
        Assert.Equal(180.0, Degrees(Math.PI), 9)
        Assert.Equal(Math.PI, Radians(180), 9)
        ' DegreesTo360 takes radians and folds both ways into 0 to 360.
        Assert.Equal(354.27, DegreesTo360(-0.1), 2)
        Assert.Equal(90.0, DegreesTo360(2.5 * Math.PI), 9)
        Assert.Equal(1.0, KnotsFromMS(1852.0 / 3600.0), 9)
        Assert.Equal(0.5144, MSFromKnots(1), 4)
        Assert.Equal(36.0, KMHperMS(10), 9)
        Assert.Equal(0.0, CelsiusFromK(273.15), 9)
    End Sub
End Class

Public Class WarningsTests
    <Fact>
    Public Sub ActiveBitsGiveTextsInStatusOrder()
        Dim w As New Warnings With {.EngStatus1 = &H8005US, .EngStatus2 = &H80US}
        Assert.Equal(4, w.Count())
        Assert.Equal("Check Engine", w.Item(1))
        Assert.Equal("Low Oil Pressure", w.Item(2))
        Assert.Equal("Emergency Stop", w.Item(3))
        Assert.Equal("Engine Shutting Down", w.Item(4))
    End Sub

    <Fact>
    Public Sub NoBitsAndIndexPastTheEndGiveEmpty()
        Dim w As New Warnings
        Assert.Equal(0, w.Count())
        Assert.Equal("", w.Item(1))
        ' SquareWarning's timer may ask for an index the status no longer has.
        w.EngStatus2 = &H1US
        Assert.Equal("Warning Level 1", w.Item(1))
        Assert.Equal("", w.Item(2))
        Assert.Equal("", w.Item(0))
    End Sub
End Class

' Has the property names of SmallGauge that GaugeSetup's presets write.
Public Class PlainGauge
    Public GaugeType As Integer
    Public LabelText As String
    Public MinValue, MaxValue, NeedleValue, AlarmHigh, AlarmLow As Single
    Public RedAreaMin, RedAreaMax, GreenAreaMin, GreenAreaMax, BlueAreaMin, BlueAreaMax As Single
    Public MajorDivs, TicsPerDiv As Integer
End Class

Public Class GaugeSetupTests
    <Fact>
    Public Sub TemperaturePresetsSetAlarmHighAndPressurePresetsAlarmLow()
        Dim g As New PlainGauge
        GaugeSetup.SetTempHigh(g, "Oil Temp", True)
        Assert.Equal("Oil Temp", g.LabelText)
        Assert.Equal(1, g.GaugeType)
        Assert.Equal(125.0F, g.AlarmHigh)
        GaugeSetup.SetTempLow(g, "Coolant", False)
        Assert.Equal(240.0F, g.AlarmHigh)
        Assert.Equal(0.0F, g.AlarmLow)
        ' The metric coolant alarm lies in the red band, inside the 130 scale.
        GaugeSetup.SetTempLow(g, "Coolant", True)
        Assert.Equal(115.0F, g.AlarmHigh)

        g = New PlainGauge
        ' Type 1 sets AlarmHigh 120 on a real gauge; the pressure presets lift it above the scale.
        GaugeSetup.SetPressLow(g, "Oil Press", True)
        Assert.Equal(10.0F, g.AlarmLow)
        Assert.Equal(1000.0F, g.AlarmHigh)
        g = New PlainGauge With {.AlarmHigh = 120}
        GaugeSetup.SetPressHigh(g, "Boost", False)
        Assert.Equal(5.0F, g.AlarmLow)
        Assert.Equal(80.0F, g.MaxValue)
        Assert.Equal(1000.0F, g.AlarmHigh)
    End Sub
End Class

Public Class StringsTests
    <Fact>
    Public Sub CaptionLoadsFromTheEmbeddedResx()
        Assert.Equal("Heading (True)", Global.PribeRex.My.Resources.strings.HDGtrue)
        Assert.Equal("Trip NM", Global.PribeRex.My.Resources.strings.TripNM)
    End Sub
End Class
