Imports PribeRex.SCommonStuff
Imports PribeRex.common

Imports DorveTix.NMEA2000_Datatypes

Imports DorveTix.PGNcommon



''' <summary>
''' Decodes NMEA 2000 message payloads into the shared Data2000 records. ExtractPGNdata routes each
''' message by its PGN number to one handler, which reads fields at fixed byte offsets with
''' BitConverter, scales them to working units and stamps the record with the UTC receive time. Most
''' handlers keep a Static source address so that one sending device feeds each record. Module-level
''' flags settle overlaps between PGNs: once 130306 wind arrives, 130323 is ignored, and any value
''' seen in 130311 stops 130310, 130312 and 130314 from overwriting that value. Handlers without a
''' Try let exceptions from short payloads reach the caller.
''' </summary>
Public Module PGNtoData


    ''' <summary>
    ''' Becomes True the first time any engine reports a nonzero tilt in 127488. Nothing in this
    ''' module sets it back to False.
    ''' </summary>
    Public TiltPresent As Boolean = False


    ''' <summary>
    ''' Set by the first accepted 130306 wind message. After that, set130323Data exits at once, so
    ''' the two wind PGNs never alternate in MyWind.
    ''' </summary>
    Public Wind306found As Boolean = False
    ''' <summary>
    ''' These three flags are set by Set130311Data when it supplies water temperature, air
    ''' temperature or pressure. Once set, the matching field is no longer written by 130310, 130312
    ''' or 130314.
    ''' </summary>
    Public Found311WaterTemp As Boolean = False
    Public Found311AirTemp As Boolean = False
    Public Found311Bar As Boolean = False


#Region "Data Translation"


    ''' <summary>
    ''' Byte 1 selects the battery detail slot and byte 0 is the sequence ID, which is the reverse
    ''' of 127508 where byte 0 is the instance. TimeRemaining and ACripple are stored raw, with no
    ''' scaling.
    ''' </summary>
    Public Sub set127506Data(PGN As sN2KMsg)


        Dim i As Byte
        i = PGN.Data(1)

        ' Instances above 15 are dropped before any array access.
        If i > 15 Then Exit Sub


        Data2000.MyBatDetail(i).DCInst = i
        Data2000.MyBatDetail(i).SID = PGN.Data(0)
        Data2000.MyBatDetail(i).DCType = PGN.Data(2)
        Data2000.MyBatDetail(i).Charge = PGN.Data(3)
        Data2000.MyBatDetail(i).Health = PGN.Data(4)
        Data2000.MyBatDetail(i).TimeRemaining = System.BitConverter.ToInt16(PGN.Data, 5)
        Data2000.MyBatDetail(i).ACripple = System.BitConverter.ToInt16(PGN.Data, 7)
        Data2000.MyBatDetail(i).Timestamp = DateTime.UtcNow

    End Sub

    ''' <summary>
    ''' Scales raw integers to units. For example, a raw voltage of 1250 becomes 12.5 V. Current is
    ''' signed, so it can be negative (discharge), and temperature is unsigned in 0.01 K steps.
    ''' </summary>
    Public Sub set127508Data(PGN As sN2KMsg)


        Dim BInstance As Byte
        BInstance = PGN.Data(0)

        If BInstance > 15 Then Exit Sub


        Data2000.MyBatteries(BInstance).Instance = BInstance
        Data2000.MyBatteries(BInstance).Voltage = System.BitConverter.ToInt16(PGN.Data, 1) * 0.01
        Data2000.MyBatteries(BInstance).Current = System.BitConverter.ToInt16(PGN.Data, 3) * 0.1
        Data2000.MyBatteries(BInstance).TempK = System.BitConverter.ToUInt16(PGN.Data, 5) * 0.01
        Data2000.MyBatteries(BInstance).SID = PGN.Data(7)
        Data2000.MyBatteries(BInstance).Timestamp = DateTime.UtcNow
    End Sub

    ''' <summary>
    ''' The first message fixes the sender in a Static that persists across calls. If that first
    ''' sender has address 0, the Static stays 0, so every sender is accepted until a nonzero
    ''' address arrives. The same pattern appears in every handler below that has a Static source.
    ''' </summary>
    Public Sub set129284Data(PGN As sN2KMsg)
        Static NavSrc As Byte = 0

        If NavSrc = 0 Then
            NavSrc = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> NavSrc Then Exit Sub
        End If


        Data2000.MyNavData.SID = PGN.Data(0)
        Data2000.MyNavData.DTW = System.BitConverter.ToUInt32(PGN.Data, 1) * 0.01
        ' Byte 5 holds four 2-bit fields. Each pair is rebuilt as low bit plus twice the high bit,
        ' giving 0..3.
        Data2000.MyNavData.BearingMag = BitValue(1, PGN.Data(5)) + BitValue(2, PGN.Data(5)) * 2
        Data2000.MyNavData.perpXd = BitValue(3, PGN.Data(5)) + BitValue(4, PGN.Data(5)) * 2
        Data2000.MyNavData.CircEntered = BitValue(5, PGN.Data(5)) + BitValue(6, PGN.Data(5)) * 2
        Data2000.MyNavData.CalcType = BitValue(7, PGN.Data(5)) + BitValue(8, PGN.Data(5)) * 2
        Data2000.MyNavData.ETA = System.BitConverter.ToUInt32(PGN.Data, 6) * 0.0001
        Data2000.MyNavData.ETdate = System.BitConverter.ToUInt16(PGN.Data, 10)
        Data2000.MyNavData.BOTD = System.BitConverter.ToUInt16(PGN.Data, 12) * 0.0001
        Data2000.MyNavData.BPTD = System.BitConverter.ToUInt16(PGN.Data, 14) * 0.0001
        Data2000.MyNavData.LastWPID = System.BitConverter.ToUInt32(PGN.Data, 16)
        Data2000.MyNavData.WPID = System.BitConverter.ToUInt32(PGN.Data, 20)
        ' Waypoint position is a signed 1e-7 degree count. The payload must reach byte 33, or
        ' BitConverter throws and the exception reaches the caller.
        Data2000.MyNavData.WPlat = System.BitConverter.ToInt32(PGN.Data, 24) * 0.0000001
        Data2000.MyNavData.WPlong = System.BitConverter.ToInt32(PGN.Data, 28) * 0.0000001
        Data2000.MyNavData.WPVMG = System.BitConverter.ToInt16(PGN.Data, 32) * 0.01
        Data2000.MyNavData.Timestamp = DateTime.UtcNow
    End Sub

    ''' <summary>
    ''' Handles the cross-track error message, using the same first-sender latch as 129284.
    ''' </summary>
    Public Sub set129283Data(PGN As sN2KMsg)
        Static XTESrc As Byte = 0

        If XTESrc = 0 Then
            XTESrc = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> XTESrc Then Exit Sub
        End If


        Data2000.MyXTE.SID = PGN.Data(0)
        ' XTEmode is the low nibble of byte 1 and NavTerm is bits 7-8 of the same byte. Bits 5-6
        ' are not read.
        Data2000.MyXTE.XTEmode = PGN.Data(1) And 15
        Data2000.MyXTE.NavTerm = BitValue(7, PGN.Data(1)) + BitValue(8, PGN.Data(1)) * 2
        ' Signed, so the sign of XTE carries the side of the track. A raw value of -250 gives
        ' -2.5.
        Data2000.MyXTE.XTE = System.BitConverter.ToInt32(PGN.Data, 2) * 0.01
        Data2000.MyXTE.Timestamp = DateTime.UtcNow
    End Sub

    ''' <summary>
    ''' The tank instance and fluid type share byte 0, so the instance is always 0..15. Any
    ''' exception, including a short payload or an instance beyond MyTanks, is shown in a message
    ''' box instead of being passed up.
    ''' </summary>
    Public Sub Set127505Data(PGN As sN2KMsg)


        Try

            Dim b As Byte = PGN.Data(0)
            Dim instance As Byte = b And 15
            ' Masks the high nibble and shifts it down by dividing by 16. For example, byte &H21
            ' gives type 2 and instance 1.
            Dim type As Byte = (b And 240) / 16


            Data2000.MyTanks(instance).Name = FluidName(type)
            Data2000.MyTanks(instance).instance = instance
            Data2000.MyTanks(instance).Type = type
            ' Level is in 0.004 steps, so a raw value of 25000 gives 100.
            Data2000.MyTanks(instance).Level = System.BitConverter.ToInt16(PGN.Data, 1) * 0.004
            Data2000.MyTanks(instance).Capacity = System.BitConverter.ToUInt32(PGN.Data, 3) * 0.0001
            Data2000.MyTanks(instance).Timestamp = DateTime.UtcNow


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Depth is unsigned in 0.01 steps and the transducer offset is signed in 0.001 steps. Both are
    ''' stored separately, and the offset is not applied here.
    ''' </summary>
    Public Sub Set128267Data(PGN As sN2KMsg)
        Static DepthSource As Byte = 0

        If DepthSource = 0 Then
            DepthSource = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> DepthSource Then Exit Sub
        End If


        Data2000.MyDepth.SID = PGN.Data(0)
        Data2000.MyDepth.depth = System.BitConverter.ToUInt32(PGN.Data, 1) * 0.01
        Data2000.MyDepth.offset = System.BitConverter.ToInt16(PGN.Data, 5) * 0.001
        Data2000.MyDepth.Timestamp = DateTime.UtcNow

    End Sub

    ''' <summary>
    ''' Besides MyMagVar, this handler also overwrites MyHeading.Variation and refreshes
    ''' MyHeading.Timestamp. Set127250Data writes the same field, so whichever message arrives last
    ''' wins.
    ''' </summary>
    Public Sub Set127258Data(PGN As sN2KMsg)
        Static MagVarSource As Byte = 0

        If MagVarSource = 0 Then
            MagVarSource = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> MagVarSource Then Exit Sub
        End If




        Data2000.MyMagVar.SID = PGN.Data(0)
        Data2000.MyMagVar.Source = PGN.Data(1)
        Data2000.MyMagVar.day = System.BitConverter.ToUInt16(PGN.Data, 2)
        Data2000.MyMagVar.Variation = System.BitConverter.ToInt16(PGN.Data, 4) * 0.0001
        Data2000.MyHeading.Variation = Data2000.MyMagVar.Variation


        Data2000.MyMagVar.Timestamp = DateTime.UtcNow
        Data2000.MyHeading.Timestamp = DateTime.UtcNow
    End Sub


    ''' <summary>
    ''' Only engine numbers 0 and 1 are accepted. Larger numbers exit before the MyEngines index is
    ''' used.
    ''' </summary>
    Public Sub Set127488Data(PGN As sN2KMsg)

        Dim EngineNumber As Integer = PGN.Data(0)
        If EngineNumber > 1 Then Exit Sub
        Data2000.MyEngines(EngineNumber).EngNum = EngineNumber
        ' RPM is in quarter steps, so a raw value of 2400 gives 600. Boost is multiplied by 100.
        Data2000.MyEngines(EngineNumber).RPM = System.BitConverter.ToUInt16(PGN.Data, 1) * 0.25
        Data2000.MyEngines(EngineNumber).Boost = System.BitConverter.ToUInt16(PGN.Data, 3) * 100
        Data2000.MyEngines(EngineNumber).Tilt = PGN.Data(5)
        If Data2000.MyEngines(EngineNumber).Tilt > 0 Then TiltPresent = True

        Data2000.MyEngines(EngineNumber).RPMTimestamp = DateTime.UtcNow
    End Sub

    ''' <summary>
    ''' Handles engine dynamic data. It shares the 0/1 engine limit with 127488 and writes the same
    ''' MyEngines slots, but keeps its own Timestamp separate from RPMTimestamp.
    ''' </summary>
    Public Sub Set127489Data(PGN As sN2KMsg)

        Dim EngineNumber As Integer = PGN.Data(0)
        If EngineNumber > 1 Then Exit Sub




        Data2000.MyEngines(EngineNumber).OilPress = System.BitConverter.ToUInt16(PGN.Data, 1) * 100 'Hg
        Data2000.MyEngines(EngineNumber).OilTemp = System.BitConverter.ToUInt16(PGN.Data, 3) * 0.1 'K
        Data2000.MyEngines(EngineNumber).EngineTemp = System.BitConverter.ToUInt16(PGN.Data, 5) * 0.01 'K
        Data2000.MyEngines(EngineNumber).Voltage = System.BitConverter.ToUInt16(PGN.Data, 7) * 0.01 'V
        Data2000.MyEngines(EngineNumber).FuelRate = System.BitConverter.ToUInt16(PGN.Data, 9) * 0.0001 'm3/s
        Data2000.MyEngines(EngineNumber).RunTime = System.BitConverter.ToUInt32(PGN.Data, 11) 'seconds
        Data2000.MyEngines(EngineNumber).CoolantPress = System.BitConverter.ToUInt16(PGN.Data, 15) * 100 'Hg


        ' Byte 19 is not read. Status1 starts at byte 20, and the payload must reach byte 25.
        Data2000.MyEngines(EngineNumber).FuelPress = System.BitConverter.ToUInt16(PGN.Data, 17) * 1000 'Hg

        Data2000.MyEngines(EngineNumber).Status1 = System.BitConverter.ToUInt16(PGN.Data, 20)
        Data2000.MyEngines(EngineNumber).Status2 = System.BitConverter.ToUInt16(PGN.Data, 22)
        Data2000.MyEngines(EngineNumber).pctLoad = PGN.Data(24)
        Data2000.MyEngines(EngineNumber).pctTorque = PGN.Data(25)
        Data2000.MyEngines(EngineNumber).Timestamp = DateTime.UtcNow

    End Sub

    ''' <summary>
    ''' Latitude is decoded first so that a whole message can be rejected before anything is stored.
    ''' </summary>
    Public Sub Set129025Data(PGN As sN2KMsg)
        Dim Latitude As Double
        Static LL1Source As Byte = 0


        If LL1Source = 0 Then
            LL1Source = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> LL1Source Then Exit Sub
        End If


        Latitude = System.BitConverter.ToInt32(PGN.Data, 0) * 0.0000001

        ' A magnitude over 90 degrees rejects the message, so the longitude from the same payload
        ' is discarded too. A raw value of 450000000 gives 45.0 and passes.
        If Math.Abs(Latitude) > 90 Then Exit Sub ' data corrupt (15Feb2020)


        Data2000.MyGPSLL.latitude = Latitude
        Data2000.MyGPSLL.longitude = System.BitConverter.ToInt32(PGN.Data, 4) * 0.0000001
        Data2000.MyGPSLL.Timestamp = DateTime.UtcNow

    End Sub

    ''' <summary>
    ''' Course and speed use 0.0001 and 0.01 scales. For example, a raw COG of 31416 gives 3.1416.
    ''' </summary>
    Public Sub Set129026Data(PGN As sN2KMsg)
        Static GpsSource As Byte = 0


        If GpsSource = 0 Then
            GpsSource = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> GpsSource Then Exit Sub
        End If


        Data2000.MyGPSCourse.SID = PGN.Data(0)

        ' Sequence IDs above 252 reject the message, but the SID itself has already been written
        ' to MyGPSCourse.
        If Data2000.MyGPSCourse.SID > 252 Then Exit Sub
        Data2000.MyGPSCourse.Ref = PGN.Data(1)
        Data2000.MyGPSCourse.COG = System.BitConverter.ToUInt16(PGN.Data, 2) * 0.0001
        Data2000.MyGPSCourse.SOG = System.BitConverter.ToUInt16(PGN.Data, 4) * 0.01
        Data2000.MyGPSCourse.Timestamp = DateTime.UtcNow

    End Sub

    ''' <summary>
    ''' Date and time handler. The SID check and source latch follow the same pattern as 129026.
    ''' </summary>
    Public Sub Set126992Data(PGN As sN2KMsg)
        Static DateTimeSource As Byte = 0

        If DateTimeSource = 0 Then
            DateTimeSource = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> DateTimeSource Then Exit Sub
        End If


        Dim TS As Double

        Data2000.MyDate.SID = PGN.Data(0)
        If Data2000.MyDate.SID > 252 Then Exit Sub


        Data2000.MyDate.Source = PGN.Data(1)

        Try
            ' A day count of 65535 is treated as not available, and the current UTC clock is used
            ' instead.
            If System.BitConverter.ToUInt16(PGN.Data, 2) < 65535 Then
                ' TS is in seconds: days times 86400 plus the time-of-day field in 0.0001 s steps.
                ' For example, day 1 with raw time 10000 gives 86401.
                TS = (System.BitConverter.ToUInt16(PGN.Data, 2) * 86400.0) + System.BitConverter.ToUInt32(PGN.Data, 4) * 0.0001
                Data2000.MyDate.timestamp = ConvertUnixTime(TS)
            Else

                TS = ConvertToUnixTimestamp(Now.ToUniversalTime)
                ' invalid.

            End If

            ' Any exception inside the Try is swallowed, so a short payload leaves SID and Source
            ' updated but keeps the old timestamp.
            Data2000.MyDate.timestamp = ConvertUnixTime(TS)


        Catch : End Try

    End Sub


    ''' <summary>
    ''' Accepts only apparent wind. The reference is the low three bits of byte 5 and must equal 2,
    ''' and a speed of 65535 means not available.
    ''' </summary>
    Public Sub Set130306Data(PGN As sN2KMsg)
        Static WindDataSource As Byte = 0

        If WindDataSource = 0 Then
            WindDataSource = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> WindDataSource Then Exit Sub
        End If


        Dim tempsingle As Single = 0

        Data2000.MyWind.SID = PGN.Data(0)
        Dim refer As Byte = CByte((PGN.Data(5) And 1) + (PGN.Data(5) And 2) + (PGN.Data(5) And 4))

        If refer <> 2 Then Exit Sub


        If System.BitConverter.ToUInt16(PGN.Data, 1) = 65535 Then Exit Sub

        tempsingle = System.BitConverter.ToUInt16(PGN.Data, 1) * 0.01

        Data2000.MyWind.Speed = tempsingle
        tempsingle = System.BitConverter.ToUInt16(PGN.Data, 3) * 0.0001
        Data2000.MyWind.RawAngle = tempsingle
        ' CorrectAngle is reset to -1 each time a new raw angle is stored. The wind, heading and
        ' boat speed handlers all follow this pattern.
        Data2000.MyWind.CorrectAngle = -1
        Wind306found = True ' we'll use this value from Transducer.
        Data2000.MyWind.Timestamp = DateTime.UtcNow


    End Sub

    ''' <summary>
    ''' Wind from this PGN is used only while no 130306 message has been accepted. Only the
    ''' transducer whose byte 0 is zero is read.
    ''' </summary>
    Public Sub set130323Data(PGN As sN2KMsg)
        Static Wind323Source As Byte = 0

        If Wind306found = True Then Exit Sub

        If Wind323Source = 0 Then
            Wind323Source = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> Wind323Source Then Exit Sub
        End If

        ' we only use data from the main Transducer, md = 0, all others ignored

        If (PGN.Data(0) And 255) <> 0 Then Exit Sub

        Dim tempsingle As Single = 0
        ' Speed and angle sit at bytes 15 and 17 here, with the reference at byte 19, instead of
        ' the byte 1/3/5 layout of 130306.
        Dim refer As Byte = PGN.Data(19)
        If refer <> 2 Then Exit Sub ' 2 = wind relative to boat centreline

        tempsingle = System.BitConverter.ToUInt16(PGN.Data, 15) * 0.01

        Data2000.MyWind.Speed = tempsingle
        tempsingle = System.BitConverter.ToUInt16(PGN.Data, 17) * 0.0001
        Data2000.MyWind.RawAngle = tempsingle
        Data2000.MyWind.CorrectAngle = -1
        Data2000.MyWind.Timestamp = DateTime.UtcNow

    End Sub

    ''' <summary>
    ''' Each field is written only while 130311 has not supplied it. Water and air temperature are
    ''' in 0.01 K steps, and pressure is stored as the raw unsigned value.
    ''' </summary>
    Public Sub Set130310Data(PGN As sN2KMsg)
        Static Env310Source As Byte = 0


        If Env310Source = 0 Then
            Env310Source = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> Env310Source Then Exit Sub
        End If


        Data2000.MyEnviron.SID = PGN.Data(0)
        If Found311WaterTemp = False Then
            Data2000.MyEnviron.Water = System.BitConverter.ToUInt16(PGN.Data, 1) * 0.01
            Data2000.MyEnviron.WaterTime = DateTime.UtcNow
        End If

        If Found311AirTemp = False Then
            Data2000.MyEnviron.Ambient = System.BitConverter.ToUInt16(PGN.Data, 3) * 0.01
            Data2000.MyEnviron.AmbTime = DateTime.UtcNow
        End If

        If Found311Bar = False Then
            Data2000.MyEnviron.Bar = System.BitConverter.ToUInt16(PGN.Data, 5)  ' *0.1 = hPa and mbars
            Data2000.MyEnviron.BarTime = DateTime.UtcNow
        End If

    End Sub

    ''' <summary>
    ''' The first 130311 value of each kind sets its flag for good, so this PGN then owns that field
    ''' over 130310, 130312 and 130314.
    ''' </summary>
    Public Sub Set130311Data(PGN As sN2KMsg)
        Static Env311Source As Byte = 0


        If Env311Source = 0 Then
            Env311Source = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> Env311Source Then Exit Sub
        End If


        Data2000.MyEnviron.SID = PGN.Data(0)

        ' Summing the six single-bit masks equals byte 1 And 63, the low six bits. Only source 0
        ' (water) and source 1 (air) are used; other sources leave temperatures untouched.
        Dim TempSource As Byte = CByte((PGN.Data(1) And 1) + (PGN.Data(1) And 2) + (PGN.Data(1) And 4) + (PGN.Data(1) And 8) + (PGN.Data(1) And 16) + (PGN.Data(1) And 32))

        If TempSource = 1 Then ' temperature actual
            Data2000.MyEnviron.Ambient = System.BitConverter.ToUInt16(PGN.Data, 2) * 0.01
            Found311AirTemp = True
            Data2000.MyEnviron.AmbTime = DateTime.UtcNow
        ElseIf TempSource = 0 Then
            Data2000.MyEnviron.Water = System.BitConverter.ToUInt16(PGN.Data, 2) * 0.01
            Found311WaterTemp = True
            Data2000.MyEnviron.WaterTime = DateTime.UtcNow
        End If

        ' Pressure at byte 6 is stored unscaled. A zero value is treated as absent and does not
        ' set Found311Bar.
        Dim press As UInt16 = System.BitConverter.ToUInt16(PGN.Data, 6)

        If press > 0 Then
            Data2000.MyEnviron.Bar = press
            Found311Bar = True
            Data2000.MyEnviron.BarTime = DateTime.UtcNow
        End If


    End Sub

    ''' <summary>
    ''' Byte 2 selects the temperature source, with 1 for air and 0 for water. Any other value is
    ''' ignored, and a value already owned by 130311 is not overwritten.
    ''' </summary>
    Public Sub Set130312Data(PGN As sN2KMsg) 'temperature
        Static Env312Source As Byte = 0

        If Env312Source = 0 Then
            Env312Source = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> Env312Source Then Exit Sub
        End If

        Data2000.MyEnviron.SID = PGN.Data(0)
        Select Case PGN.Data(2)
            Case 1
                If Found311AirTemp = False Then
                    Data2000.MyEnviron.Ambient = System.BitConverter.ToUInt16(PGN.Data, 3) * 0.01
                    Data2000.MyEnviron.AmbTime = DateTime.UtcNow
                End If
            Case 0
                If Found311WaterTemp = False Then
                    Data2000.MyEnviron.Water = System.BitConverter.ToUInt16(PGN.Data, 3) * 0.01
                    Data2000.MyEnviron.WaterTime = DateTime.UtcNow
                End If

        End Select


    End Sub

    ''' <summary>
    ''' Only pressure source 0 is used. The value is a signed 32-bit number scaled by 0.001 before
    ''' it goes into Bar, so this Bar differs in scale from the raw 130310 and 130311 values.
    ''' </summary>
    Public Sub Set130314Data(PGN As sN2KMsg)
        Static Env314Source As Byte = 0

        If Env314Source = 0 Then
            Env314Source = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> Env314Source Then Exit Sub
        End If


        Data2000.MyEnviron.SID = PGN.Data(0)
        Dim PressSource As Byte = PGN.Data(2)

        Select Case PressSource

            Case 0
                If Found311Bar = False Then
                    Dim press As Integer = System.BitConverter.ToInt32(PGN.Data, 3)
                    Data2000.MyEnviron.Bar = press * 0.001
                    Data2000.MyEnviron.BarTime = DateTime.UtcNow
                End If
            Case Else
                ' we don't catch other types of data
        End Select

    End Sub


    ''' <summary>
    ''' Stores the raw water speed in 0.01 steps and resets CorrectedSpeed to -1. The second speed
    ''' field, the sensor type and the trailing word are copied into MyBoatSpeed as they are.
    ''' </summary>
    Public Sub Set128259Data(PGN As sN2KMsg)
        Static WaterSpeedSource As Byte = 0

        If WaterSpeedSource = 0 Then
            WaterSpeedSource = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> WaterSpeedSource Then Exit Sub
        End If


        Dim TempSpeed As Single

        Data2000.MyBoatSpeed.sid = PGN.Data(0)
        TempSpeed = System.BitConverter.ToUInt16(PGN.Data, 1) * 0.01
        Data2000.MyBoatSpeed.RawSpeed = TempSpeed
        Data2000.MyBoatSpeed.CorrectedSpeed = -1
        Data2000.MyBoatSpeed.NotUsed1 = System.BitConverter.ToUInt16(PGN.Data, 3) * 0.01
        Data2000.MyBoatSpeed.SensorType = PGN.Data(5)
        Data2000.MyBoatSpeed.Resv = System.BitConverter.ToUInt16(PGN.Data, 6)
        Data2000.MyBoatSpeed.Timestamp = DateTime.UtcNow

    End Sub

    ''' <summary>
    ''' Reads two 32-bit distances at bytes 6 and 10. Only the first, the log distance, is stored
    ''' into ODO, and it is unscaled.
    ''' </summary>
    Public Sub Set128275Data(PGN As sN2KMsg)
        Static WaterGage As Byte = 0

        If WaterGage = 0 Then
            WaterGage = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> WaterGage Then Exit Sub
        End If


        Dim LogDistance As UInt32
        Dim TripDistance As UInt32
        LogDistance = System.BitConverter.ToUInt32(PGN.Data, 6)

        TripDistance = System.BitConverter.ToUInt32(PGN.Data, 10)    ' can choose trip later if coded.


        Data2000.MyBoatSpeed.ODO = LogDistance


    End Sub

    ''' <summary>
    ''' Each AC line takes 18 bytes: 1 byte of flags, four 2-byte words, two 4-byte words and 1 byte
    ''' for power factor. The length check before the loop makes sure all lines fit after the 2-byte
    ''' header.
    ''' </summary>
    Public Sub set127504Data(PGN As sN2KMsg)
        Dim GenNumber As Byte = 0
        Dim Numlines As Byte = 0
        Dim DataIndex As Integer = 0

        GenNumber = PGN.Data(0)
        Numlines = PGN.Data(1)

        If GenNumber > UBound(Data2000.MyGenerators) Then Exit Sub
        ' For example, Numlines = 2 needs 2 + 36 = 38 bytes. A zero line count passes the check
        ' and leaves an empty line set.
        If 2 + Numlines * 18 > PGN.Data.Length Then Exit Sub

        Data2000.MyGenerators(GenNumber).Instance = GenNumber
        Data2000.MyGenerators(GenNumber).Numlines = Numlines
        Data2000.MyGenerators(GenNumber).Timestamp = DateTime.UtcNow
        ' ReDim without Preserve discards the previous lines. The array gets indices 0..Numlines,
        ' but only 1..Numlines are filled.
        ReDim Data2000.MyGenerators(GenNumber).Lines(Numlines)


        DataIndex = 2

        For LineNo As Integer = 1 To Numlines
            ' LineNum is bits 1-2 and WaveForm is bits 3-5 of the line's first byte, rebuilt as
            ' binary numbers through BitValue.
            Data2000.MyGenerators(GenNumber).Lines(LineNo).LineNum = BitValue(1, PGN.Data(DataIndex)) + BitValue(2, PGN.Data(DataIndex)) * 2
            Data2000.MyGenerators(GenNumber).Lines(LineNo).WaveForm = BitValue(3, PGN.Data(DataIndex)) + BitValue(4, PGN.Data(DataIndex)) * 2 + BitValue(5, PGN.Data(DataIndex)) * 4

            DataIndex = DataIndex + 1
            Data2000.MyGenerators(GenNumber).Lines(LineNo).Voltage = System.BitConverter.ToUInt16(PGN.Data, DataIndex) * 0.01
            DataIndex = DataIndex + 2
            Data2000.MyGenerators(GenNumber).Lines(LineNo).Current = System.BitConverter.ToUInt16(PGN.Data, DataIndex) * 0.1
            DataIndex = DataIndex + 2
            Data2000.MyGenerators(GenNumber).Lines(LineNo).Freq = System.BitConverter.ToUInt16(PGN.Data, DataIndex) * 0.01
            DataIndex = DataIndex + 2
            Data2000.MyGenerators(GenNumber).Lines(LineNo).BreakSize = System.BitConverter.ToUInt16(PGN.Data, DataIndex) * 0.1
            DataIndex = DataIndex + 2
            Data2000.MyGenerators(GenNumber).Lines(LineNo).PowerW = System.BitConverter.ToUInt32(PGN.Data, DataIndex)
            DataIndex = DataIndex + 4
            Data2000.MyGenerators(GenNumber).Lines(LineNo).VAR = System.BitConverter.ToUInt32(PGN.Data, DataIndex)
            DataIndex = DataIndex + 4
            Data2000.MyGenerators(GenNumber).Lines(LineNo).PowerFactor = PGN.Data(DataIndex) * 0.01
            DataIndex = DataIndex + 1
        Next

    End Sub

    ''' <summary>
    ''' The inverter index is checked against the MyInverters bounds. Byte 3 packs State in the low
    ''' four bits and Enabled in bits 5-6.
    ''' </summary>
    Public Sub Set127509Data(PGN As sN2KMsg)
        Dim InvChrger As Byte


        InvChrger = PGN.Data(0)
        If InvChrger > UBound(Data2000.MyInverters) Then Exit Sub
        Data2000.MyInverters(InvChrger).Instance = InvChrger
        Data2000.MyInverters(InvChrger).ACinstance = PGN.Data(1)
        Data2000.MyInverters(InvChrger).DCinstance = PGN.Data(2)

        Data2000.MyInverters(InvChrger).State = BitValue(1, PGN.Data(3)) + BitValue(2, PGN.Data(3)) * 2 + BitValue(3, PGN.Data(3)) * 4 + BitValue(4, PGN.Data(3)) * 8 ' 4 bits
        Data2000.MyInverters(InvChrger).Enabled = BitValue(5, PGN.Data(3)) + BitValue(6, PGN.Data(3)) * 2 ' 2 bits 0,1, or 3 error)
        Data2000.MyInverters(InvChrger).Timestamp = DateTime.UtcNow
    End Sub

    ''' <summary>
    ''' Heading, deviation and variation all use 0.0001 scales. Deviation and variation are signed,
    ''' while heading is unsigned.
    ''' </summary>
    Public Sub Set127250Data(PGN As sN2KMsg)
        Static HeadingSource As Byte = 0

        If HeadingSource = 0 Then
            HeadingSource = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> HeadingSource Then Exit Sub
        End If


        Dim tempsingle As Single = 0
        Dim tempvar As Single
        Dim tempdbl As Double

        Data2000.MyHeading.SID = PGN.Data(0)
        tempsingle = System.BitConverter.ToUInt16(PGN.Data, 1) * 0.0001
        Data2000.MyHeading.RawHDG = tempsingle
        Data2000.MyHeading.CorrectHDG = -1

        Data2000.MyHeading.deviation = System.BitConverter.ToInt16(PGN.Data, 3) * 0.0001

        tempvar = System.BitConverter.ToInt16(PGN.Data, 5) * 0.0001

        tempdbl = tempvar
        Dim test As Double = Degrees(tempdbl) 'assumes radians are being passed in 'desired degrees
        tempvar = tempdbl
        ' Variation is kept only when the raw word is not &H7FFF (the not-available marker) and
        ' the Degrees result is under 200 in magnitude. Otherwise the previous
        ' MyHeading.Variation, possibly set by 127258, is kept.
        If System.BitConverter.ToInt16(PGN.Data, 5) <> &H7FFF And Math.Abs(test) < 200 Then Data2000.MyHeading.Variation = tempvar
        ' The heading reference is bits 1-2 of byte 7, giving a value from 0 to 3.
        Data2000.MyHeading.ref = BitValue(1, PGN.Data(7)) + BitValue(2, PGN.Data(7)) * 2

        Data2000.MyHeading.Timestamp = DateTime.UtcNow
    End Sub


    ''' <summary>
    ''' Yaw is unsigned, and pitch and roll are signed, all in 0.0001 steps.
    ''' </summary>
    Public Sub Set127257Data(PGN As sN2KMsg)
        Static AttitudeSource As Byte = 0


        If AttitudeSource = 0 Then
            AttitudeSource = PGN.SrcAddr
        Else
            If PGN.SrcAddr <> AttitudeSource Then Exit Sub
        End If


        Data2000.MyAttitude.SID = PGN.Data(0)
        Data2000.MyAttitude.Yaw = System.BitConverter.ToUInt16(PGN.Data, 1) * 0.0001
        Data2000.MyAttitude.Pitch = System.BitConverter.ToInt16(PGN.Data, 3) * 0.0001
        Data2000.MyAttitude.Roll = System.BitConverter.ToInt16(PGN.Data, 5) * 0.0001
        Data2000.MyAttitude.Timestamp = DateTime.UtcNow

    End Sub

    ''' <summary>
    ''' Returns bit bitnum of byt as 0 or 1, where bit 1 is the least significant. For example, byt
    ''' = 44 (binary 101100) gives 1 for bits 3, 4 and 6. A bitnum outside 1..8 falls through the
    ''' Select and returns 0.
    ''' </summary>
    Public Function BitValue(bitnum As Byte, byt As Byte) As Byte
        Select Case bitnum

            Case 1
                Return byt And 1
            Case 2
                Return (byt And 2) / 2
            Case 3
                Return (byt And 4) / 4
            Case 4
                Return (byt And 8) / 8
            Case 5
                Return (byt And 16) / 16
            Case 6
                Return (byt And 32) / 32
            Case 7
                Return (byt And 64) / 64
            Case 8
                Return (byt And 128) / 128
        End Select
    End Function


    ''' <summary>
    ''' The single entry point: it routes a decoded message to its handler by PGN number. Any PGN
    ''' not listed, and the 129033 and 952101 cases that have no body, are ignored without error.
    ''' </summary>
    Public Sub ExtractPGNdata(PGN As sN2KMsg)


        Select Case PGN.PGN

            Case 128275
                Set128275Data(PGN)

            Case 127504 '$PCDIN,01FB03,00003008,02,01,D0,FF,FF,FF,FF,40,02,E8,03,05,01,00,00,FF,FF,FF,19,32,8000,8000,8000,8000,FF,FF,FF,FF,81,02,E8,03,05,01,00,00,FF,FF,FF,19,32,8000,8000,8000,8000,FF,FF,FF,FF,*68
                set127504Data(PGN)


            Case 127509'$PCDIN,01FD07,00003008,04,01,08,21,22,FF,36,00,01,00,FF,FF,FF,FF,FF,FF,FF,FF,FF,*41
                Set127509Data(PGN)

            Case 127506 '$PCDIN,01F209,00003008,01,12,00,0C,01,FF,8C,00,50,12,51,12,5F,12,41,00,*7D
                set127506Data(PGN)

            Case 127508'Battery State $PCDIN,01F214,00003008,00,01,40,06,9E,03,FF,OK
                set127508Data(PGN)

            Case 129284 '  Nav Data $PCDIN,01F112,00003008,00,18,97,00,00,00,57,E8,01,00,FF,C9,88,1A,01,00,4A,04,01,00,F6,2E,27,01,00,6B,77,01,00,CC,4B,1D,F1,FF,37,0C,FF,FF,05,01,85,46,00,03,00,FF,29,0B,5C,ED,3A,35,31,04,00,A1,5D,*7B
                set129284Data(PGN)
            Case 129283 '  xte $PCDIN,01F10D,00003008,00,3A,97,01,BB,FF,FF,FF,CD,70,0F,66,FF,FF,FF,FF,FF,FF,FF,*64
                set129283Data(PGN)


            Case 127488 '  Engine Rapid UPdate $PCDIN,01F200,000083Smt,01,35,00,51,9A,A9,0C,AB,18,FF,7F,*71
                Set127488Data(PGN)


            Case 127489'''Engine dynamic $PCDIN,01F201,000083Smt,01,8B,21,CC,00,00,00,00,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,F8,FF,FF,FF,*58
                Set127489Data(PGN)

            Case 129025'Lat Lon rapid Update $PCDIN,01F801,000083Smt,01,7C,F3,C1,89,48,BB,BA,82,*46
                Set129025Data(PGN)


            Case 129026'GPS COG SOG $PCDIN,01FB02,000083Smt,42,0D,C8,00,B3,01,FF,FF,*02
                Set129026Data(PGN)


            Case 129033 '$PCDIN,01FD21,000083Smt,37,FA,FF,7F,FF,FF,80,CD,97,ED,40,8D,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,ED,01,01,05,0A,68,06,04,FF,06,FF,6C,6F,77,14,AC,/RESERVED/CC,/FORMULA/80,49,3C,*46

            Case 126992 '$PCDIN,01F305,000083Smt,01,00,FF,C1,72,78,AA,00,FF,FF,*46
                Set126992Data(PGN)


            Case 130306 'Wind (400ms) =  $PCDIN,01FD02,00008008,01,C6,13,30,33,02,FF,FF,FF,FF,FF,FF,*63
                '$PCDIN,01FD02,00008008,01,0D,14,38,4F,12,FF,FF,FF,FF,FF,FF,*46
                'PGN 130306 Wind Data 
                Set130306Data(PGN)
            Case 130310 ' (1000ms) $PCDIN,01F50E,000083Smt,01,06,5C,D1,A0,49,A0,49,*48

                Set130310Data(PGN)

            Case 130311'Env (980) - $PCDIN,01F50E,000083Smt,01,06,65,49,A0,49,*18
                Set130311Data(PGN)


            Case 130312
                Set130312Data(PGN)

            Case 130314
                Set130314Data(PGN)

            Case 130323
                set130323Data(PGN)

            Case 128259 '$PCDIN,01F502,00008008,01,7C,FF,FF,FF,FF,FF,FF,*5E
                ' $PCDIN,01F802,000083Smt,01,32,00,FF,FF,FF,FF,04,00,*2E
                Set128259Data(PGN)


            Case 127505 'tanks
                '$PCDIN,01F70D,00083Smt,01,BD,9E,91,43,00,00,D1,14,0C,E1,16,42,00,95,0B,D1,14,*4D
                Set127505Data(PGN)

            Case 128267
                Set128267Data(PGN)

            Case 127250 '$PCDIN,01F112,00008008,04,28,EB,F0,FF,7F,FF,FF,FF,*1E
                Set127250Data(PGN)
            Case 127257
                Set127257Data(PGN)

            Case 127258 '$PCDIN,01F805,000083Smt,01,FA,5C,28,AD,00,83,B2,00,*06
                Set127258Data(PGN)
                '$PCDIN,01F112,000083Smt,02,11,89,FF,FF,50,CF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,FF,*42

            Case 952101


        End Select

        Return

    End Sub

#End Region



End Module
