Imports DorveTix
Imports QuavaNix
Imports Xunit

Public Class PgnRoundTripTests
    ''' <summary>
    ''' D is the shared Data2000 that ExtractPGNdata fills; each assert reads it right after the
    ''' matching decode.
    ''' </summary>
    Private Shared ReadOnly D As AllData = PGNcommon.Data2000

    <Fact>
    Public Sub EveryBuilderDecodesBackToItsValues()
        Dim gen As New PGNcommon.GenStatus With {.Instance = 1, .Numlines = 2}
        ReDim gen.Lines(2)
        gen.Lines(1) = New PGNcommon.GenInstance With {.LineNum = 1, .WaveForm = 2, .Voltage = 230.5, .Current = 12.3,
            .Freq = 50.01, .BreakSize = 16, .PowerW = 2800, .VAR = 300, .PowerFactor = 0.95}
        gen.Lines(2) = New PGNcommon.GenInstance With {.LineNum = 2, .WaveForm = 1, .Voltage = 120.25, .Current = 4.5,
            .Freq = 60, .BreakSize = 30, .PowerW = 500, .VAR = 20, .PowerFactor = 0.8}
        Dim msg = MakePGN.Make127504(gen)
        ' The length is 2 leading bytes plus 18 per line: 2 + 36 = 38 for two lines.
        Assert.Equal(2 + 18 * 2, msg.Length)
        PGNtoData.ExtractPGNdata(msg)
        ' The decoded generator is stored at the index given by its Instance, 1.
        With D.MyGenerators(1)
            Assert.Equal(2, .Numlines)
            Assert.Equal(2, .Lines(1).WaveForm)
            Assert.Equal(230.5, .Lines(1).Voltage, 6)
            Assert.Equal(0.95, .Lines(1).PowerFactor, 6)
            Assert.Equal(2, .Lines(2).LineNum)
            Assert.Equal(4.5, .Lines(2).Current, 6)
            Assert.Equal(60, .Lines(2).Freq, 6)
            Assert.Equal(30, .Lines(2).BreakSize, 6)
            Assert.Equal(500, .Lines(2).PowerW)
            Assert.Equal(20, .Lines(2).VAR)
            Assert.Equal(0.8, .Lines(2).PowerFactor, 6)
        End With

        PGNtoData.ExtractPGNdata(MakePGN.Make127509(New PGNcommon.InvertStatus With {.Instance = 1, .ACinstance = 2, .DCinstance = 3, .State = 5, .Enabled = 1}))
        ' The five fields are compared as one Byte array, so each must decode to the exact byte
        ' that was built.
        Assert.Equal(New Byte() {1, 2, 3, 5, 1}, {D.MyInverters(1).Instance, D.MyInverters(1).ACinstance, D.MyInverters(1).DCinstance, D.MyInverters(1).State, D.MyInverters(1).Enabled})

        ' The battery lands at index 2 from its Instance, and the negative current must survive
        ' the round trip.
        PGNtoData.ExtractPGNdata(MakePGN.Make127508(New PGNcommon.BatStatus With {.Instance = 2, .Voltage = 12.6, .Current = -15.3, .TempK = 298.15, .SID = 9}))
        Assert.Equal(12.6, D.MyBatteries(2).Voltage, 6)
        Assert.Equal(-15.3, D.MyBatteries(2).Current, 6)
        Assert.Equal(298.15, D.MyBatteries(2).TempK, 6)
        Assert.Equal(9, D.MyBatteries(2).SID)

        PGNtoData.ExtractPGNdata(MakePGN.Make128259(New PGNcommon.BoatSpeed With {.sid = 4, .CorrectedSpeed = 3.5, .NotUsed1 = 3.8, .SensorType = 1}))
        ' The builder takes CorrectedSpeed, and the decoder returns it as RawSpeed; it is checked
        ' to five places, looser than the six used elsewhere.
        Assert.Equal(3.5, D.MyBoatSpeed.RawSpeed, 5)
        Assert.Equal(3.8, D.MyBoatSpeed.NotUsed1, 6)
        Assert.Equal(1, D.MyBoatSpeed.SensorType)

        Dim eng As New PGNcommon.EngData With {.EngNum = 1, .RPM = 2000, .Boost = 150000, .Tilt = 5, .OilPress = 350000,
            .OilTemp = 360.5, .EngineTemp = 353.15, .Voltage = 13.8, .FuelRate = 0.0012, .RunTime = 3600,
            .CoolantPress = 120000, .FuelPress = 300000, .Status1 = 5, .Status2 = &H80, .pctLoad = 55, .pctTorque = 60}
        ' Both engine PGNs decode into the same record, MyEngines(1), so both must run before the
        ' With block checks fields from each.
        PGNtoData.ExtractPGNdata(MakePGN.Make127488(eng))
        PGNtoData.ExtractPGNdata(MakePGN.Make127489(eng))
        With D.MyEngines(1)
            ' DoubleTolerance allows a relative error of 5e-5: OilPress 350000 may be off by 17.5,
            ' while FuelRate 0.0012 uses the floor of 1 and may be off by 0.00005.
            Assert.Equal({2000.0, 150000, 5, 350000, 360.5, 353.15, 13.8, 0.0012, 3600, 120000, 300000},
                         {.RPM, .Boost, .Tilt, .OilPress, .OilTemp, .EngineTemp, .Voltage, .FuelRate, .RunTime, .CoolantPress, .FuelPress}, New DoubleTolerance)
            ' The status bytes are cast to Integer so that the array compares against plain
            ' integer literals.
            Assert.Equal({5, &H80, 55, 60}, {CInt(.Status1), CInt(.Status2), .pctLoad, .pctTorque})
        End With

        ' CorrectAngle goes in and comes back as RawAngle, as the boat speed does above.
        PGNtoData.ExtractPGNdata(MakePGN.Make130306(New PGNcommon.WindData With {.SID = 3, .Speed = 2.55, .CorrectAngle = 0.5}))
        Assert.Equal(2.55, D.MyWind.Speed, 5)
        Assert.Equal(0.5, D.MyWind.RawAngle, 5)

        ' A negative offset is checked here; DecodeTests covers a positive one.
        PGNtoData.ExtractPGNdata(MakePGN.Make128267(New PGNcommon.DepthData With {.SID = 7, .depth = 11.02, .offset = -0.5}))
        Assert.Equal(11.02, D.MyDepth.depth, 6)
        Assert.Equal(-0.5, D.MyDepth.offset, 6)

        PGNtoData.ExtractPGNdata(MakePGN.Make129025(New PGNcommon.GPSLL With {.latitude = 47.6062, .longitude = -122.3321}))
        Assert.Equal(47.6062, D.MyGPSLL.latitude, 6)
        Assert.Equal(-122.3321, D.MyGPSLL.longitude, 6)

        ' COG is given in radians: 1.5708 is a quarter turn.
        PGNtoData.ExtractPGNdata(MakePGN.Make129026(New PGNcommon.GPSCourse With {.SID = 4, .Ref = 1, .COG = 1.5708, .SOG = 5.5}))
        Assert.Equal({1, 1.5708, 5.5}, {D.MyGPSCourse.Ref, D.MyGPSCourse.COG, D.MyGPSCourse.SOG}, New DoubleTolerance)

        ' WPVMG is negative so that a signed decode is checked; a value toward the waypoint could
        ' also be negative.
        Dim nav As New PGNcommon.NavData With {.SID = 1, .DTW = 1234.56, .BearingMag = 1, .perpXd = 2, .CircEntered = 1, .CalcType = 3,
            .ETA = 3600, .ETdate = 20000, .BOTD = 1.2345, .BPTD = 0.5, .LastWPID = 7, .WPID = 8, .WPlat = 47.5, .WPlong = -122.25, .WPVMG = -3.25}
        PGNtoData.ExtractPGNdata(MakePGN.Make129284(nav))
        With D.MyNavData
            Assert.Equal(New Byte() {1, 2, 1, 3}, {.BearingMag, .perpXd, .CircEntered, .CalcType})
            Assert.Equal({1234.56, 3600, 20000, 1.2345, 0.5, 7, 8, 47.5, -122.25, -3.25},
                         {.DTW, .ETA, .ETdate, .BOTD, .BPTD, .LastWPID, .WPID, .WPlat, .WPlong, .WPVMG}, New DoubleTolerance)
        End With

        ' The tank name comes from Type: 1 must read back as "Fresh Water", stored under instance
        ' 3.
        PGNtoData.ExtractPGNdata(MakePGN.Make127505(New PGNcommon.FluidData With {.instance = 3, .Type = 1, .Level = 75, .Capacity = 200}))
        Assert.Equal("Fresh Water", D.MyTanks(3).Name)
        Assert.Equal(75, D.MyTanks(3).Level, 6)
        Assert.Equal(200, D.MyTanks(3).Capacity, 6)

        PGNtoData.ExtractPGNdata(MakePGN.Make129283(New PGNcommon.XTEdata With {.SID = 1, .XTEmode = 2, .NavTerm = 1, .XTE = -12.5}))
        Assert.Equal({2, 1, -12.5}, {D.MyXTE.XTEmode, D.MyXTE.NavTerm, D.MyXTE.XTE}, New DoubleTolerance)

        ' The builder sends the clock's time of day; it comes back to within a second or so.
        PGNtoData.ExtractPGNdata(MakePGN.Make126992(New PGNcommon.Date_Time With {.SID = 2}))
        ' The window from -1 to 3 s allows for the gap between building and checking, and for the
        ' resolution of the sent time.
        Assert.InRange((Date.UtcNow - D.MyDate.timestamp).TotalSeconds, -1, 3)

        PGNtoData.ExtractPGNdata(MakePGN.make130310(New PGNcommon.Environ With {.SID = 1, .Water = 293.15, .Ambient = 300.25, .Bar = 1013}))
        Assert.Equal({293.15, 300.25, 1013}, {D.MyEnviron.Water, D.MyEnviron.Ambient, D.MyEnviron.Bar}, New DoubleTolerance)

        PGNtoData.ExtractPGNdata(MakePGN.Make127250(New PGNcommon.HeadingData With {.SID = 1, .CorrectHDG = 1.2345, .deviation = -0.0123, .Variation = 0.2443, .ref = 1}))
        Assert.Equal({1.2345, -0.0123, 0.2443, 1}, {D.MyHeading.RawHDG, D.MyHeading.deviation, D.MyHeading.Variation, D.MyHeading.ref}, New DoubleTolerance)
    End Sub

    <Fact>
    Public Sub WindDecodersSkipNotAvailableSpeedAndRead130323()
        ' The speed field holds all-ones bytes, and after this message both speed and angle must
        ' keep the 5.11 and 1 from the message before it. So the whole message is skipped, not
        ' just its speed.
        Dim msg As New NMEA2000_Datatypes.sN2KMsg With {.PGN = 130306, .Length = 6, .Data = New Byte() {1, &HFF, &HFF, &H88, &H13, &HFA, 0, 0}}
        PGNtoData.ExtractPGNdata(MakePGN.Make130306(New PGNcommon.WindData With {.Speed = 5.11, .CorrectAngle = 1}))
        PGNtoData.ExtractPGNdata(msg)
        Assert.Equal(5.11, D.MyWind.Speed, 5)
        Assert.Equal(1, D.MyWind.RawAngle, 5)

        ' 130323 is used only while no 130306 has been seen.
        PGNtoData.Wind306found = False
        ' Data(19) is 20 bytes, indices 0 to 19. Only bytes 15 to 19 are set; the rest stay zero.
        Dim data(19) As Byte
        data(15) = &HE8 : data(16) = &H3        ' 10.00 m/s
        data(17) = &H88 : data(18) = &H13       ' 0.5000 rad
        data(19) = 2
        ' The Length of 20 matches the array, so the decoder can reach byte 19.
        PGNtoData.ExtractPGNdata(New NMEA2000_Datatypes.sN2KMsg With {.PGN = 130323, .Length = 20, .Data = data})
        Assert.Equal(10, D.MyWind.Speed, 5)
        Assert.Equal(0.5, D.MyWind.RawAngle, 5)
    End Sub

    Private Class DoubleTolerance
        Implements IEqualityComparer(Of Double)
        Public Overloads Function Equals(a As Double, b As Double) As Boolean Implements IEqualityComparer(Of Double).Equals
            ' The tolerance is relative to a's magnitude, with a floor of 1, so small values are
            ' compared absolutely to 5e-5.
            Return Math.Abs(a - b) <= 0.00005 * Math.Max(1, Math.Abs(a))
        End Function
        Public Overloads Function GetHashCode(a As Double) As Integer Implements IEqualityComparer(Of Double).GetHashCode
            ' A constant hash forces Equals on every pair; that is enough for element-by-element
            ' assert comparisons.
            Return 0
        End Function
    End Class
End Class
