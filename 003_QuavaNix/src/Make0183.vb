' Builds NMEA 0183 sentences from boat data, finishes each one with AddChecksum, and writes it to
' both S1 and S2. send0183 opens the two ports itself and then sends its seven sentences in a
' fixed order. SendTBS, SendVDR, SendVPW and SendXDR write to S1 and S2 without opening them, and
' Close0183 closes both. MakeAll0183PGN packs each fresh reading into an NMEA 2000 message and
' hands the bytes to MasterSender. On the input side, text arriving on S1 is passed on to S2,
' while text from S2 goes to Decode0183, which parses APB sentences into the shared S2Data that
' MakeAll0183PGN can later read.
Option Explicit On
Imports DorveTix

Public Module Make0183
    ''' <summary>
    ''' The DataIn events of S1 and S2 are handled at the bottom of the module, so input from one
    ''' can end up on the other.
    ''' </summary>
    Public WithEvents S1 As New DorveTix.SerialOut
    Public WithEvents S2 As New DorveTix.SerialOut
    ''' <summary>
    ''' Only Decode0183 writes to this, from APB sentences; each field group it updates gets a UTC
    ''' timestamp.
    ''' </summary>
    Public S2Data As New DorveTix.AllData

    ''' <summary>
    ''' Removes everything up to and including the first "$" and everything from the first "*" on,
    ''' so a sentence that is already framed gets a fresh checksum. The checksum is the XOR of every
    ''' remaining character code, written as two hex digits: "AB" gives 0x41 Xor 0x42 = 0x03, which
    ''' returns "$AB*03". Convert.ToByte raises an OverflowException for a character above code 255.
    ''' </summary>
    Public Function AddChecksum(ByVal g As String) As String
        Dim i, cs As Integer
        Dim s As String
        Dim c As Char
        i = InStr(g, "$")
        cs = 0
        If i > 0 Then
            ' Keeps only the text after the "$", which leaves the talker and type as the first
            ' characters.
            g = Right$(g, Len(g) - i)
        End If
        i = InStr(g, "*")
        If i > 0 Then
            g = Left$(g, i - 1)
        End If
        For Each c In g
            cs = cs Xor Convert.ToByte(c)
        Next

        s = "$" & g & "*" & cs.ToString("X2")
        Return s
    End Function
    ''' <summary>
    ''' Produces the fields time, status "A", latitude, N/S, longitude, E/W, speed in knots, course,
    ''' ddmmyy date, variation and E/W. Time and date both come from Date.UtcNow at the moment of
    ''' the call.
    ''' </summary>
    Public Function RMC0183(ByVal daytime As DateTime, ByVal LL As DorveTix.PGNcommon.GPSLL, ByVal course As DorveTix.PGNcommon.GPSCourse, ByVal var As DorveTix.PGNcommon.MagVar) As String
        Dim rs, dateStr As String
        Dim deg As Integer
        Dim mins, val As Double
        rs = "GPRMC,"
        Dim hour, min, sec As Integer, msec As Double, timeStr As String
        With Date.UtcNow
            hour = .Hour
            min = .Minute
            sec = .Second
            msec = .Millisecond
            ' Subtracting 2000 leaves the two-digit year that the ddmmyy field needs, for years in
            ' the 2000s.
            dateStr = CommonStuff.USformat(.Day, "00") & CommonStuff.USformat(.Month, "00") & CommonStuff.USformat(.Year - 2000, "00")
        End With
        ' Milliseconds are padded to three digits, which gives hhmmss.sss.
        timeStr = CommonStuff.USformat(hour, "00") & CommonStuff.USformat(min, "00") & CommonStuff.USformat(sec, "00") & "." & CommonStuff.USformat(msec, "000") & ","
        rs = rs & timeStr & "A,"
        val = Math.Abs(LL.latitude)
        deg = Int(val)
        ' This equals the fractional degrees times 60. A value of 51.5 gives deg 51 and mins 30,
        ' which is written as "5130.00000". Because val has already passed through Abs, Int simply
        ' truncates, and the sign becomes the hemisphere letter.
        mins = val * 60 - deg * 60
        rs = rs & CommonStuff.USformat(deg, "00") & CommonStuff.USformat(mins, "00.00000") & "," & CommonStuff.NorS(LL.latitude) & ","
        val = Math.Abs(LL.longitude)
        deg = Int(val)
        mins = val * 60 - deg * 60
        rs = rs & CommonStuff.USformat(deg, "000") & CommonStuff.USformat(mins, "00.00000") & "," & CommonStuff.EorW(LL.longitude) & ","
        rs = rs & CommonStuff.USformat(PribeRex.SCommonStuff.KnotsFromMS(course.SOG), "0.0") & ","
        ' When Ref is 0, COG is formatted as it stands; any other Ref adds the variation before
        ' DegreesTo360 is applied.
        If course.Ref = 0 Then
            rs = rs & CommonStuff.USformat(PribeRex.SCommonStuff.DegreesTo360(course.COG), "0.0") & ","
        Else
            rs = rs & CommonStuff.USformat(PribeRex.SCommonStuff.DegreesTo360(course.COG + var.Variation), "0.0") & ","
        End If
        ' Variation is written as a magnitude, and EorW turns its sign into the hemisphere letter.
        rs = rs & dateStr & "," & CommonStuff.USformat(System.Math.Abs(PribeRex.SCommonStuff.Degrees(var.Variation)), "0.00") & "," & CommonStuff.EorW(var.Variation)
        RMC0183 = AddChecksum(rs)
    End Function
    ''' <summary>
    ''' Opens both ports on every call, then builds each sentence once and writes the same text to
    ''' S1 and S2. An exception while opening, building or sending lands in the empty Catch, so the
    ''' sentences after that point are skipped for this pass and the caller is not told.
    ''' </summary>
    Public Sub send0183(ByVal data As DorveTix.AllData, ByVal outPort1 As String, outbaud1 As Integer, ByVal outPort2 As String, outbaud2 As Integer, sendHDG As Boolean)
        Dim outstr As String
        outstr = ""

        Try


            S1.OpenPort(outPort1, outbaud1)
            S2.OpenPort(outPort2, outbaud2)

            outstr = GLL0183(data.MyGPSLL)
            S1.Send(outstr)
            S2.Send(outstr)

            outstr = QuavaNix.Make0183.RMC0183(data.MyDate.timestamp, data.MyGPSLL, data.MyGPSCourse, data.MyMagVar)
            S1.Send(outstr)
            S2.Send(outstr)

            outstr = MWV0183(data)
            S1.Send(outstr)
            S2.Send(outstr)

            outstr = MTW0183(data)
            S1.Send(outstr)
            S2.Send(outstr)

            outstr = VHW0183(data)
            S1.Send(outstr)
            S2.Send(outstr)

            outstr = HDG0183(data)
            ' HDG reaches S1 only when sendHDG is True, but S2 always gets it.
            If sendHDG = True Then S1.Send(outstr)
            S2.Send(outstr)

            outstr = DPT0183(data)
            S1.Send(outstr)
            S2.Send(outstr)

        Catch
            'Noop
        End Try
    End Sub
    ''' <summary>
    ''' Returns without sending when PolarTarget is below 0.01. The unit letter is N when Speedunits
    ''' is exactly "Knots" and K otherwise. PolarTarget and Eff are formatted without any unit
    ''' conversion.
    ''' </summary>
    Public Sub SendTBS(ByVal data As PribeRex.common.Idata, ByVal outPort1 As String, outbaud1 As Integer, ByVal outPort2 As String, outbaud2 As Integer)
        Dim outstr As String = ""

        If data.PolarTarget < 0.01 Then Exit Sub


        If data.Speedunits = "Knots" Then
            outstr = "PBGTBS," & CommonStuff.USformat(data.PolarTarget, "#0.0") & ",N," & CommonStuff.USformat(data.Eff, "#0.0")
            outstr = AddChecksum(outstr)
        Else
            outstr = "PBGTBS," & CommonStuff.USformat(data.PolarTarget, "#0.0") & ",K," & CommonStuff.USformat(data.Eff, "#0.0")
            outstr = AddChecksum(outstr)
        End If

        S1.Send(outstr)
        S2.Send(outstr)
    End Sub
    ''' <summary>
    ''' Sends the current set and drift computed from the ground vector (COG, SOG) and the water
    ''' vector (HDG, STW). Nothing is sent only when both COG and STW are below 0.01.
    ''' </summary>
    Public Sub SendVDR(ByVal data As PribeRex.common.Idata, ByVal outPort1 As String, outbaud1 As Integer, ByVal outPort2 As String, outbaud2 As Integer)
        Dim outstr As String = ""
        Dim setCOG, driftspeed, setMagCOG As Double
        setMagCOG = 0
        setCOG = 0

        If data.COG < 0.01 And data.STW < 0.01 Then Exit Sub
        ' setMagCOG is passed ByRef. It keeps its starting value of 0 when SOG is 0.01 or less,
        ' because DriftMagnitude assigns the angle only after that check.
        driftspeed = DriftMagnitude(data.COG, data.SOG, data.STW, data.HDG, setMagCOG)
        If data.CourseMag = True Then
            ' In this branch the computed angle is treated as magnetic and the true set is the
            ' angle plus variation. One wrap brings it back into range, so 350 + 15 = 365 becomes
            ' 5. A value of exactly 360 is left as is.
            setCOG = setMagCOG + data.Variation
            If setCOG < 0 Then setCOG = setCOG + 360
            If setCOG > 360 Then setCOG = setCOG - 360
            If data.Speedunits = "Knots" Then
                outstr = "IIVDR," & CommonStuff.USformat(setCOG, "##0.0") & ",T," & CommonStuff.USformat(setMagCOG, "##0.0") & ",M," & CommonStuff.USformat(driftspeed, "#0.0") & ",N"
                outstr = AddChecksum(outstr)
            Else
                outstr = "IIVDR," & CommonStuff.USformat(setCOG, "##0.0") & ",T," & CommonStuff.USformat(setMagCOG, "##0.0") & ",M," & CommonStuff.USformat(driftspeed, "#0.0") & ",K"
                outstr = AddChecksum(outstr)
            End If
        Else
            ' In this branch the computed angle goes in the T field, and the M field is the angle
            ' minus variation, wrapped once in the same way.
            setCOG = setMagCOG - data.Variation
            If setCOG < 0 Then setCOG = setCOG + 360
            If setCOG > 360 Then setCOG = setCOG - 360
            If data.Speedunits = "Knots" Then
                outstr = "IIVDR," & CommonStuff.USformat(setMagCOG, "##0.0") & ",T," & CommonStuff.USformat(setCOG, "##0.0") & ",M," & CommonStuff.USformat(driftspeed, "#0.0") & ",N"
                outstr = AddChecksum(outstr)
            Else
                outstr = "IIVDR," & CommonStuff.USformat(setMagCOG, "##0.0") & ",T," & CommonStuff.USformat(setCOG, "##0.0") & ",M," & CommonStuff.USformat(driftspeed, "#0.0") & ",K"
                outstr = AddChecksum(outstr)
            End If
        End If

        S1.Send(outstr)
        S2.Send(outstr)
    End Sub
    ''' <summary>
    ''' Skips only when VMG is exactly zero. Both the knots field and the m/s field are always
    ''' written. VMG is read as knots when Speedunits is "Knots" and as m/s otherwise, and the other
    ''' field is converted from it.
    ''' </summary>
    Public Sub SendVPW(ByVal data As PribeRex.common.Idata, ByVal outPort1 As String, outbaud1 As Integer, ByVal outPort2 As String, outbaud2 As Integer)
        If Math.Abs(data.VMG) = 0 Then Exit Sub

        Dim outstr As String = ""

        If data.Speedunits = "Knots" Then
            outstr = "IIVPW," & CommonStuff.USformat(data.VMG, "#0.00") & ",N," & CommonStuff.USformat(PribeRex.SCommonStuff.MSFromKnots(data.VMG), "#0.00") & ",M"
        Else
            outstr = "IIVPW," & CommonStuff.USformat(PribeRex.SCommonStuff.KnotsFromMS(data.VMG), "#0.00") & ",N," & CommonStuff.USformat(data.VMG, "#0.00") & ",M"
        End If
        outstr = AddChecksum(outstr)
        S1.Send(outstr)
        S2.Send(outstr)
    End Sub
    ''' <summary>
    ''' Sends a single XDR transducer group: type A, the heel value, unit D and the name HEEL.
    ''' data.Heel is formatted without conversion.
    ''' </summary>
    Public Sub SendXDR(ByVal data As PribeRex.common.Idata, ByVal outPort1 As String, outbaud1 As Integer, ByVal outPort2 As String, outbaud2 As Integer)
        Dim outstr As String = ""

        outstr = "IIXDR,A," & CommonStuff.USformat(data.Heel, "#0.0") & ",D,HEEL"
        outstr = AddChecksum(outstr)
        S1.Send(outstr)
        S2.Send(outstr)
    End Sub
    Public Sub Close0183()
        S1.close()
        S2.close()
    End Sub
    ''' <summary>
    ''' Produces latitude, longitude, UTC time and status "A". The time is taken from Date.UtcNow
    ''' after the position has been formatted.
    ''' </summary>
    Public Function GLL0183(ByVal LL As DorveTix.PGNcommon.GPSLL) As String
        Dim rs As String
        Dim deg As Integer
        Dim mins, val As Double
        rs = "GPGLL,"
        Dim hour, min, sec As Integer, msec As Double, timeStr As String
        timeStr = ""
        val = Math.Abs(LL.latitude)
        ' Whole degrees take two digits for latitude and three for longitude, so 5.25 gives "0515.00000".
        deg = Int(val)
        ' (val - deg) * 60 gives the same minutes as the RMC form, for example 0.25 degrees gives
        ' 15 minutes.
        mins = (val - deg) * 60
        rs = rs & CommonStuff.USformat(deg, "00") & CommonStuff.USformat(mins, "00.00000") & "," & CommonStuff.NorS(LL.latitude) & ","
        val = Math.Abs(LL.longitude)
        deg = Int(val)
        mins = (val - deg) * 60
        rs = rs & CommonStuff.USformat(deg, "000") & CommonStuff.USformat(mins, "00.00000") & "," & CommonStuff.EorW(LL.longitude) & ","
        With Date.UtcNow
            hour = .Hour
            min = .Minute
            sec = .Second
            msec = .Millisecond
        End With
        timeStr = CommonStuff.USformat(hour, "00") & CommonStuff.USformat(min, "00") & CommonStuff.USformat(sec, "00") & "." & CommonStuff.USformat(msec, "000") & ","
        rs = rs & timeStr & "A"

        Return AddChecksum(rs)

    End Function
    ''' <summary>
    ''' Sends the wind angle flagged R, relative, followed by the wind speed converted from m/s to
    ''' knots with unit N and status A.
    ''' </summary>
    Public Function MWV0183(ByVal InData As DorveTix.AllData) As String
        Dim rs As String
        Dim as1 As String
        rs = "IIMWV,"
        as1 = ""
        as1 = CommonStuff.USformat(PribeRex.SCommonStuff.DegreesTo360(InData.MyWind.CorrectAngle), "0.0") & ",R," & CommonStuff.USformat(PribeRex.SCommonStuff.KnotsFromMS(InData.MyWind.Speed), "0.0") & ",N,A"
        rs = rs & as1
        Return AddChecksum(rs)
    End Function
    Public Function VHW0183(ByVal InData As DorveTix.AllData) As String
        Dim rs As String
        Dim as1 As String
        rs = "VWVHW,"
        as1 = ""
        ' The T field is CorrectHDG plus Variation, and the M field is CorrectHDG alone. The same
        ' CorrectedSpeed is written once in knots and once in km/h.
        as1 = CommonStuff.USformat(PribeRex.SCommonStuff.DegreesTo360(InData.MyHeading.CorrectHDG + InData.MyHeading.Variation), "0.0") & ",T," & CommonStuff.USformat(PribeRex.SCommonStuff.Degrees(InData.MyHeading.CorrectHDG), "0.0") & ",M," & CommonStuff.USformat(PribeRex.SCommonStuff.KnotsFromMS(InData.MyBoatSpeed.CorrectedSpeed), "0.0") & ",N," & CommonStuff.USformat(PribeRex.SCommonStuff.KMHperMS(InData.MyBoatSpeed.CorrectedSpeed), "0.0") & ",K"
        rs = rs & as1
        Return AddChecksum(rs)
    End Function
    Public Function MTW0183(ByVal InData As DorveTix.AllData) As String
        Dim rs As String
        Dim as1 As String
        rs = "IIMTW,"
        as1 = ""
        ' The stored water value goes through CelsiusFromK before it is written with unit C.
        as1 = CommonStuff.USformat(PribeRex.SCommonStuff.CelsiusFromK(InData.MyEnviron.Water), "0.0") & ",C"
        rs = rs & as1
        Return AddChecksum(rs)
    End Function
    Public Function DPT0183(ByVal InData As DorveTix.AllData) As String
        Dim rs As String
        Dim as1 As String
        rs = "SDDPT,"
        as1 = ""
        ' Depth and offset are written as stored, each to one decimal.
        as1 = CommonStuff.USformat(InData.MyDepth.depth, "0.0") & "," & CommonStuff.USformat(InData.MyDepth.offset, "0.0")
        rs = rs & as1
        Return AddChecksum(rs)
    End Function
    Public Function HDM0183(ByVal InData As DorveTix.AllData) As String
        Dim rs As String
        Dim as1 As String
        rs = "HCHDM,"
        as1 = ""
        ' Contains only the heading value and the M flag, with no deviation or variation.
        as1 = CommonStuff.USformat(PribeRex.SCommonStuff.DegreesTo360(InData.MyHeading.CorrectHDG), "0.0") & ",M"
        rs = rs & as1
        Return AddChecksum(rs)
    End Function
    ''' <summary>
    ''' Writes heading, deviation and variation. Each of the last two is written as an absolute
    ''' value, with its sign moved into an E/W letter by EorW.
    ''' </summary>
    Public Function HDG0183(ByVal InData As DorveTix.AllData) As String
        Dim rs As String
        Dim as1 As String
        rs = "HCHDG,"
        as1 = ""
        as1 = CommonStuff.USformat(PribeRex.SCommonStuff.DegreesTo360(InData.MyHeading.CorrectHDG), "0.0") & ","
        rs = rs & as1
        as1 = CommonStuff.USformat(PribeRex.SCommonStuff.DegreesTo360(Math.Abs(InData.MyHeading.deviation)), "0.0") & "," & CommonStuff.EorW(InData.MyHeading.deviation) & ","
        rs = rs & as1
        as1 = CommonStuff.USformat(PribeRex.SCommonStuff.DegreesTo360(Math.Abs(InData.MyHeading.Variation)), "0.0") & "," & CommonStuff.EorW(InData.MyHeading.Variation)
        rs = rs & as1
        Return AddChecksum(rs)
    End Function
    ''' <summary>
    ''' Each reading group is sent only when its timestamp passes ValidTime with ExpireS. The GPS
    ''' group sends three messages (position, course, and date) all gated on MyGPSLL.Timestamp. Any
    ''' exception is shown in a message box, and the groups after it are skipped.
    ''' </summary>
    Public Sub MakeAll0183PGN(ByVal InData As DorveTix.AllData, ByVal ExpireS As Long)
        ' Starts as an empty array and is handed to GetPGNbytes for every message in turn.
        Dim mydata(-1) As Byte
        Dim PGN As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Try

            'gps ll
            If CommonStuff.ValidTime(InData.MyGPSLL.Timestamp, ExpireS) = True Then
                PGN = QuavaNix.MakePGN.Make129025(InData.MyGPSLL)
                DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
                PGN = QuavaNix.MakePGN.Make129026(InData.MyGPSCourse)
                DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
                PGN = QuavaNix.MakePGN.Make126992(InData.MyDate)
                DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
            End If

            'depth
            If CommonStuff.ValidTime(InData.MyDepth.Timestamp, ExpireS) = True Then
                PGN = QuavaNix.MakePGN.Make128267(InData.MyDepth)
                DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
            End If

            'temp
            If CommonStuff.ValidTime(InData.MyEnviron.WaterTime, ExpireS) = True Then
                PGN = QuavaNix.MakePGN.make130310(InData.MyEnviron)
                DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
            End If

            'speed
            If CommonStuff.ValidTime(InData.MyBoatSpeed.Timestamp, ExpireS) = True Then
                PGN = QuavaNix.MakePGN.Make128259(InData.MyBoatSpeed)
                DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
            End If

            'wind
            If CommonStuff.ValidTime(InData.MyWind.Timestamp, ExpireS) = True Then
                PGN = QuavaNix.MakePGN.Make130306(InData.MyWind)
                DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
            End If
            'waypoint data

            If InData.MyNavData.WPID > 0 Then
                If CommonStuff.ValidTime(InData.MyNavData.Timestamp, ExpireS) = True Then
                    ' The message built from MyXTE is gated on MyNavData's timestamp, not on
                    ' MyXTE's own timestamp.
                    PGN = QuavaNix.MakePGN.Make129283(InData.MyXTE)
                    DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                    DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
                    get2000.Send2000(PGN)
                    PGN = QuavaNix.MakePGN.Make129284(InData.MyNavData)
                    DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                    DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
                    get2000.Send2000(PGN)
                End If
            End If
            'heading/hdg
            If CommonStuff.ValidTime(InData.MyHeading.Timestamp, ExpireS) = True Then
                PGN = QuavaNix.MakePGN.Make127250(InData.MyHeading)
                DorveTix.PGNcommon.GetPGNbytes(PGN, mydata)
                DorveTix.PGNcommon.MasterSender.SendBytes(mydata)
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    Private Sub S1_DataIn(ByVal dstr As String) Handles S1.DataIn
        ' Input from S1 is forwarded to S2 unchanged, and none of it is parsed here.
        S2.Send(dstr)
    End Sub
    Private Sub S2_DataIn(ByVal dstr As String) Handles S2.DataIn
        Decode0183(dstr)
    End Sub
    ''' <summary>
    ''' The sentence type is taken as characters 4 to 6 after "$" and a two-letter talker, so
    ''' "$GPAPB,..." gives "APB". Only APB is handled, and it is echoed to S1 before it is parsed.
    ''' Errors are swallowed by the empty Catch.
    ''' </summary>
    Public Sub Decode0183(ByVal nmeastr As String)
        Dim outstr As String = ""
        Dim values(11) As String
        Dim indx1, indx2, ival, j As Integer
        Dim steerDir, xteUnits As String

        Try
            If Len(nmeastr) > 5 And InStr(nmeastr, "$") = 1 Then outstr = Mid(nmeastr, 4, 3)

            If outstr = "APB" Then
                'echo it
                S1.Send(nmeastr)
                'APB parse
                'APB     = Autopilot Sentence "B"
                '01      = Status
                '          A = general warning flag
                '          A = Not used for AutoPilot
                '         99 = Cross Track Error Magnitude
                '          L = Steer Left to correct error
                '          N = Cross Track Error units - nautical miles/knots
                '          V = Arrival Circle or Perpendicular passed
                '          V = Arrival Circle or Perpendicular passed
                '         99 = Bearing Origin to Destination
                '          M = Bearing Type
                '       C048 = Destination waypoint ID
                '       11.8 = Bearing, present position to destination
                '          M = Bearing, present position to destination, degrees True/Magnetic
                '       11.8 = Heading to steer to destination waypoint
                '          M = Bearing type
                '          *35 = Checksum
                '$GPAPB,A,A,0.10,R,N,V,V,010,M,DEST,012,M,011,M*0B

                indx1 = 2
                ' Each values(j) is the text between the j-th and (j+1)-th commas, and values(0)
                ' is never used. In the example sentence, values(3) is "0.10", (4) "R", (5) "N",
                ' (9) "M", (10) "DEST" and (11) "012".
                For j = 1 To 11
                    ival = InStr(indx1, nmeastr, ",", CompareMethod.Text)
                    indx2 = InStr(ival + 1, nmeastr, ",", CompareMethod.Text)
                    values(j) = Mid(nmeastr, ival + 1, indx2 - ival - 1)
                    indx1 = indx2
                Next
                If values(3) <> "" Then
                    S2Data.MyXTE.XTE = Val(values(3))
                    steerDir = values(4)
                    ' A steer direction of L makes the cross-track error negative; any other
                    ' letter leaves it positive.
                    If steerDir = "L" Then S2Data.MyXTE.XTE = -S2Data.MyXTE.XTE
                    xteUnits = values(5)
                    If xteUnits = "N" Then
                        ' The error is converted to metres: N multiplies by 1852 and K by 1000,
                        ' and any other unit letter leaves the number as parsed. The example
                        ' "0.10,R,N" stores 185.2.
                        S2Data.MyXTE.XTE = 1852 * S2Data.MyXTE.XTE
                    ElseIf xteUnits = "K" Then
                        S2Data.MyXTE.XTE = S2Data.MyXTE.XTE * 1000
                    End If
                    S2Data.MyXTE.Timestamp = System.DateTime.UtcNow
                Else

                    ' With an empty error field, XTE is set to 1000000 and its timestamp is not
                    ' refreshed.
                    S2Data.MyXTE.XTE = 1000000
                End If
                If values(9) = "M" Then
                    S2Data.MyNavData.BearingMag = 1
                Else
                    S2Data.MyNavData.BearingMag = 0
                End If
                If values(10) <> "" Then
                    ' WPID is used only as a flag, 1 or 0, and it is what MakeAll0183PGN checks
                    ' before sending waypoint data.
                    S2Data.MyNavData.WPID = 1
                    S2Data.MyNavData.WPName = values(10)
                Else
                    S2Data.MyNavData.WPID = 0
                    S2Data.MyNavData.WPName = ""
                End If

                If values(11) <> "" Then
                    ' The field is passed through Radians and stored as a Single, so "012" stores
                    ' Radians(12); an empty field stores -1.
                    S2Data.MyNavData.BPTD = CSng(PribeRex.SCommonStuff.Radians(Val(values(11))))
                Else
                    S2Data.MyNavData.BPTD = -1
                End If

                S2Data.MyNavData.Timestamp = System.DateTime.UtcNow
            End If


        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Computes the vector difference of the ground track (SOG along COG) and the water track (STW
    ''' along HDG), using polartorect for each. It returns the length of that difference and puts
    ''' its direction into the angle argument. Equal vectors give x3 = y3 = 0 and a magnitude of 0.
    ''' When SOG is 0.01 or less, it returns 0 and leaves the angle argument unchanged.
    ''' </summary>
    Public Function DriftMagnitude(ByVal COG As Double, ByVal SOG As Double, ByVal STW As Double, ByVal HDG As Double, ByRef angle As Double) As Double
        Dim magnitude, altspd As Double
        Dim COGy, COGx, HDGx, HDGy, x3, y3 As Single
        magnitude = 0
        altspd = SOG
        If SOG > 0.01 Then
            CommonStuff.polartorect(altspd, COG, COGx, COGy)
            altspd = STW
            CommonStuff.polartorect(altspd, HDG, HDGx, HDGy)
            x3 = COGx - HDGx
            y3 = COGy - HDGy
            angle = CommonStuff.PolarAngfromRect(x3, y3)
            magnitude = Math.Sqrt((x3 * x3) + (y3 * y3))
        End If
        Return magnitude
    End Function

End Module
