' Builds NMEA 2000 messages (sN2KMsg) from the plain data records in PGNcommon, with one Make
' function per parameter group, plus a small fuel-rate helper. Every Make function follows the
' same path: fill the header, allocate a 1786-entry Data buffer, scale each input by a fixed
' factor, convert it to a fixed-width integer, split it into bytes with BitConverter at fixed
' offsets, and finally set Length. The functions share no state, so callers may invoke them in any
' order and as often as they like. A conversion that fails part way is swallowed by each
' function's Try, and the partly filled message is still returned.
Option Explicit On


Imports DorveTix
Imports PribeRex
Imports System.Drawing


Public Module MakePGN


#Region "127504 Status of Generator"
    '****************************************************************************************************************************************
    Public Function Make127504(ByVal G As DorveTix.PGNcommon.GenStatus) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            ' Timestamp, source 0, priority 3 and destination 255 form the header used by most
            ' builders here; Length starts at 0 so a message that fails before its last step
            ' reports no payload.
            Msg.Timestamp = 0
            Msg.PGN = 127504
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ' The buffer always holds 1786 entries whatever the payload size; only the first
            ' Length entries are meaningful to whoever sends the message.
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = G.Instance
            Msg.Data(1) = G.Numlines     'Number of AC lines

            Dim i As Integer
            ' N is the write cursor: bytes 0 and 1 hold instance and line count, so per-line data
            ' starts at 2 and N ends equal to the payload length.
            Dim N As Integer = 2         'N denotes number of bytes
            ' Lines is read from index 1 up to Numlines, so Lines(0) is never used; with Numlines
            ' = 0 the loop is skipped and Length becomes 2. Each pass writes 1+2+2+2+2+4+4+1 = 18
            ' bytes, so three lines give N = 2 + 54 = 56.
            For i = 1 To G.Numlines
                'Line Number/WaveForm
                Msg.Data(N) = (G.Lines(i).LineNum + (G.Lines(i).WaveForm * 4) + 224)
                N += 1
                'Voltage
                Dim VOLT As UInt16 = G.Lines(i).Voltage * 100
                Dim b As Byte()
                ' BitConverter returns bytes in the host's order, so on a little-endian machine
                ' b(0) is the low byte; every split in this module relies on that.
                b = System.BitConverter.GetBytes(VOLT)
                'First Byte
                Msg.Data(N) = b(0)
                N += 1
                'Second Byte
                Msg.Data(N) = b(1)
                N += 1
                'Current
                Dim AMPS As UInt16 = G.Lines(i).Current * 10
                b = System.BitConverter.GetBytes(AMPS)
                'First Byte
                Msg.Data(N) = b(0)
                N += 1
                'Second Byte
                Msg.Data(N) = b(1)
                N += 1

                'Frequency
                Dim FREQ As UInt16 = G.Lines(i).Freq * 100
                b = System.BitConverter.GetBytes(FREQ)
                'First Byte
                Msg.Data(N) = b(0)
                N += 1
                'Second Byte
                Msg.Data(N) = b(1)
                N += 1
                'BreakerSize
                Dim BS As UInt16 = G.Lines(i).BreakSize * 10
                b = System.BitConverter.GetBytes(BS)
                'First Byte
                Msg.Data(N) = b(0)
                N += 1
                'Second Byte
                Msg.Data(N) = b(1)
                N += 1

                'Real Power
                Dim POW As UInt32 = G.Lines(i).PowerW
                b = System.BitConverter.GetBytes(POW)
                'First Byte
                Msg.Data(N) = b(0)
                N += 1
                'Second Byte
                Msg.Data(N) = b(1)
                N += 1
                'Third Byte
                Msg.Data(N) = b(2)
                N += 1
                'Forth Byte
                Msg.Data(N) = b(3)
                N += 1

                'Reactive
                Dim REACT As UInt32 = G.Lines(i).VAR
                b = System.BitConverter.GetBytes(REACT)
                'First Byte
                Msg.Data(N) = b(0)
                N += 1
                'Second Byte
                Msg.Data(N) = b(1)
                N += 1
                'Third Byte
                Msg.Data(N) = b(2)
                N += 1
                'Forth Byte
                Msg.Data(N) = b(3)
                N += 1

                'Power Factor
                Msg.Data(N) = G.Lines(i).PowerFactor * 100
                N += 1

            Next

            ' Length is set only after every line succeeded, so any overflow in the loop leaves it
            ' at 0.
            Msg.Length = N

        Catch ex As Exception
        End Try
        ' The message is returned even after an exception, so the caller must check Length to tell
        ' a good payload from a failed one.
        Return Msg
    End Function

#End Region

#Region "127509 Inverter/Charger Status"
    '****************************************************************************************************************************************
    Public Function Make127509(ByVal I As DorveTix.PGNcommon.InvertStatus) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.Timestamp = 0
            Msg.PGN = 127509
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = I.Instance
            Msg.Data(1) = I.ACinstance
            Msg.Data(2) = I.DCinstance

            'State and Enabled
            Msg.Data(3) = I.State + (I.Enabled * 16) + 192

            ' Byte 3 packs State in the low bits, Enabled times 16 above it and 192 setting the
            ' top two bits; State 2 with Enabled 1 gives 2+16+192 = 210.
            Msg.Length = 4

        Catch ex As Exception
        End Try
        Return Msg
    End Function

#End Region

#Region "127508 Battery Status"
    '****************************************************************************************************************************************
    Public Function Make127508(ByVal B As DorveTix.PGNcommon.BatStatus) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.Timestamp = 0
            Msg.PGN = 127508
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = B.Instance
            'Voltage
            Dim VOLTS As Int16 = B.Voltage * 100
            Dim P As Byte()
            P = System.BitConverter.GetBytes(VOLTS)
            Msg.Data(1) = P(0)
            Msg.Data(2) = P(1)
            'Current
            VOLTS = B.Current * 10
            P = System.BitConverter.GetBytes(VOLTS)
            Msg.Data(3) = P(0)
            Msg.Data(4) = P(1)
            'Temperature
            Dim TK As UInt16 = B.TempK * 100
            P = System.BitConverter.GetBytes(TK)
            Msg.Data(5) = P(0)
            Msg.Data(6) = P(1)

            ' In this group the sequence ID goes last, at byte 7, while most other builders put it
            ' at byte 0.
            Msg.Data(7) = B.SID


            Msg.Length = 8

        Catch ex As Exception
        End Try
        Return Msg
    End Function

#End Region

#Region "128259 Boat Speed"
    '****************************************************************************************************************************************
    Public Function Make128259(ByVal BS As DorveTix.PGNcommon.BoatSpeed) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.Timestamp = 0
            Msg.PGN = 128259
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = BS.sid

            Dim SPD As UInt16
            ' Math.Abs discards the sign, so astern speed is sent as the same positive number as
            ' ahead speed; 3.25 gives 325.
            SPD = Math.Abs(BS.CorrectedSpeed) * 100
            Dim P As Byte()
            P = System.BitConverter.GetBytes(SPD)
            Msg.Data(1) = P(0)
            Msg.Data(2) = P(1)
            'Ground referenced speed
            SPD = BS.NotUsed1 * 100
            P = System.BitConverter.GetBytes(SPD)
            Msg.Data(3) = P(0)
            Msg.Data(4) = P(1)
            Msg.Data(5) = BS.SensorType

            Msg.Length = 6

        Catch ex As Exception
        End Try
        Return Msg
    End Function
#End Region

#Region "127489 Engine Dynamic Parameters"
    '****************************************************************************************************************************************
    Public Function Make127489(ByVal E As DorveTix.PGNcommon.EngData) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.Timestamp = 0
            Msg.PGN = 127489
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = E.EngNum
            'Oil press
            Dim OP As UInt16
            ' The pressure is divided by 100 rather than multiplied: 350000 becomes 3500.
            OP = E.OilPress * 0.01
            Dim P As Byte()
            P = System.BitConverter.GetBytes(OP)
            Msg.Data(1) = P(0)
            Msg.Data(2) = P(1)
            'Oil Temp
            OP = E.OilTemp * 10
            P = System.BitConverter.GetBytes(OP)
            Msg.Data(3) = P(0)
            Msg.Data(4) = P(1)
            'Engine temp
            OP = E.EngineTemp * 100
            P = System.BitConverter.GetBytes(OP)
            Msg.Data(5) = P(0)
            Msg.Data(6) = P(1)
            'Voltage
            Dim IV As Int16
            IV = E.Voltage * 100
            P = System.BitConverter.GetBytes(IV)
            Msg.Data(7) = P(0)
            Msg.Data(8) = P(1)
            'Fuel Rate
            Dim FR As Int16
            ' FuelRate is scaled by 10000 into a signed 16-bit value, so only magnitudes up to
            ' 3.2767 fit; larger values throw and leave Length at 0.
            FR = E.FuelRate * 10000
            P = System.BitConverter.GetBytes(FR)
            Msg.Data(9) = P(0)
            Msg.Data(10) = P(1)
            'RunTime
            Dim RT As UInt32
            ' Run time is copied unscaled into four bytes, so it must be a whole non-negative
            ' count that fits UInt32.
            RT = E.RunTime
            P = System.BitConverter.GetBytes(RT)
            Msg.Data(11) = P(0)
            Msg.Data(12) = P(1)
            Msg.Data(13) = P(2)
            Msg.Data(14) = P(3)
            'Coolant press
            OP = E.CoolantPress * 0.01
            P = System.BitConverter.GetBytes(OP)
            Msg.Data(15) = P(0)
            Msg.Data(16) = P(1)
            'Fuel Press 
            OP = E.FuelPress * 0.001
            P = System.BitConverter.GetBytes(OP)
            Msg.Data(17) = P(0)
            Msg.Data(18) = P(1)
            'Reserved
            Msg.Data(19) = 127
            'Status 1
            Dim SB As UInt16
            ' The status words are passed through as 16-bit bit fields, low byte first.
            SB = E.Status1
            P = System.BitConverter.GetBytes(SB)
            Msg.Data(20) = P(0)
            Msg.Data(21) = P(1)
            'Status 2
            SB = E.Status2
            P = System.BitConverter.GetBytes(SB)
            Msg.Data(22) = P(0)
            Msg.Data(23) = P(1)
            'load
            Msg.Data(24) = E.pctLoad
            'Torque
            Msg.Data(25) = E.pctTorque


            Msg.Length = 26

        Catch ex As Exception
        End Try
        Return Msg
    End Function

#End Region


#Region "127488 Engine Rapid"
    '****************************************************************************************************************************************
    Public Function Make127488(ByVal E As DorveTix.PGNcommon.EngData) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.Timestamp = 0
            Msg.PGN = 127488
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = E.EngNum
            'RPM
            Dim RPM As UInt16
            ' RPM is sent in quarter-revolution steps: 1500 RPM gives 6000.
            RPM = E.RPM * 4
            Dim P As Byte()
            P = System.BitConverter.GetBytes(RPM)
            Msg.Data(1) = P(0)
            Msg.Data(2) = P(1)
            'Boost
            Dim Boost As UInt16
            ' Boost is divided by 100, the same scaling as oil and coolant pressure in 127489.
            Boost = E.Boost * 0.01
            P = System.BitConverter.GetBytes(Boost)
            Msg.Data(3) = P(0)
            Msg.Data(4) = P(1)
            'Tilt
            Msg.Data(5) = E.Tilt
            ' The last two bytes are filled with 255 to pad the payload to 8 bytes.
            Msg.Data(6) = 255
            Msg.Data(7) = 255


            Msg.Length = 8

        Catch ex As Exception
        End Try
        Return Msg
    End Function

#End Region


#Region "130306 Wind Data"
    '****************************************************************************************************************************************
    Public Function Make130306(ByVal W As DorveTix.PGNcommon.WindData) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.Timestamp = 0
            Msg.PGN = 130306
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = W.SID
            'Wind Speed
            Dim WS As UInt16
            ' The sign is dropped here too; 12.34 gives 1234, and speeds above 655.35 overflow.
            WS = Math.Abs(W.Speed * 100)
            Dim P As Byte()
            P = System.BitConverter.GetBytes(WS)
            Msg.Data(1) = P(0)
            Msg.Data(2) = P(1)
            'Wind Angle
            Dim WA As UInt16
            ' Angle times 10000 must stay between 0 and 6.5535 once made positive; 1.5 gives
            ' 15000.
            WA = Math.Abs(W.CorrectAngle) * 10000
            P = System.BitConverter.GetBytes(WA)
            Msg.Data(3) = P(0)
            Msg.Data(4) = P(1)
            ' The reference passed in is ignored: it is forced to 2 before packing, so byte 5 is
            ' always 2 + 248 = 250.
            W.Ref = 2   'True Ref
            'Reference
            Msg.Data(5) = W.Ref + 248


            Msg.Length = 6

        Catch ex As Exception
        End Try
        Return Msg
    End Function

#End Region

#Region "128267 Depth"
    '****************************************************************************************************************************************
    Public Function Make128267(ByVal D As DorveTix.PGNcommon.DepthData) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.Timestamp = 0
            Msg.PGN = 128267
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = D.SID
            'Depth
            Dim dp As UInt32
            ' Depth in hundredths in an unsigned 32-bit value; 12.5 gives 1250, and a negative
            ' depth throws.
            dp = D.depth * 100
            Dim P As Byte()
            P = System.BitConverter.GetBytes(dp)
            Msg.Data(1) = P(0)
            Msg.Data(2) = P(1)
            Msg.Data(3) = P(2)
            Msg.Data(4) = P(3)

            'Offset
            Dim ofs As Int16
            ' Offset in thousandths, signed, so about -32.768 to 32.767; -0.5 gives -500.
            ofs = D.offset * 1000
            P = System.BitConverter.GetBytes(ofs)
            Msg.Data(5) = P(0)
            Msg.Data(6) = P(1)

            Msg.Data(7) = 255


            Msg.Length = 8

        Catch ex As Exception
        End Try
        Return Msg
    End Function

#End Region

#Region "129025 GPS Position"
    '****************************************************************************************************************************************
    Public Function Make129025(ByVal G As DorveTix.PGNcommon.GPSLL) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg
        ' ICoord is declared outside the Try and shared by both coordinates, so a value that fails
        ' the range check leaves it holding its previous content: 0 for latitude, or the latitude
        ' value for longitude.
        Dim ICoord As Integer

        Try
            Msg.Timestamp = 0
            Msg.PGN = 129025
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            ' Coordinates are sent in 1e-7 degree steps; 47.6062 gives 476062000. A value outside
            ' the check shows a modal message box, and the message is still built and returned
            ' with Length 8.
            If Math.Abs(G.latitude) <= 360 Then
                ICoord = G.latitude * 10000000

            Else
                MsgBox("Latitude-" & Format(G.latitude, ""))
            End If


            Dim P As Byte()
            P = System.BitConverter.GetBytes(ICoord)
            Msg.Data(0) = P(0)
            Msg.Data(1) = P(1)
            Msg.Data(2) = P(2)
            Msg.Data(3) = P(3)

            If Math.Abs(G.longitude) <= 360 Then
                ICoord = G.longitude * 10000000

            Else
                MsgBox("Longitude-" & Format(G.longitude, ""))

            End If

            P = System.BitConverter.GetBytes(ICoord)
            Msg.Data(4) = P(0)
            Msg.Data(5) = P(1)
            Msg.Data(6) = P(2)
            Msg.Data(7) = P(3)

            Msg.Length = 8

        Catch ex As Exception
            ' Unlike the other builders, a failure here is reported to the user with both
            ' coordinates before the message is returned with Length 0.
            MsgBox("Latitude-" & Format(G.latitude, "") & "    Longitude-" & Format(G.longitude, ""))

        End Try
        Return Msg
    End Function

#End Region

#Region "129026 GPS Course Speed"
    '****************************************************************************************************************************************
    Public Function Make129026(ByVal G As DorveTix.PGNcommon.GPSCourse) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.Timestamp = 0
            Msg.PGN = 129026
            Msg.SrcAddr = 0
            Msg.Priority = 3
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = G.SID

            ' The reference byte is copied as given, with no packing or fixed high bits added.
            Msg.Data(1) = G.Ref


            Dim COG As UInt16
            Dim P As Byte()
            ' Course times 10000 must lie between 0 and 6.5535 or the conversion throws.
            COG = G.COG * 10000
            P = System.BitConverter.GetBytes(COG)
            Msg.Data(2) = P(0)
            Msg.Data(3) = P(1)

            Dim SOG As UInt16
            ' Speed over ground in hundredths; 5.5 gives 550.
            SOG = G.SOG * 100
            P = System.BitConverter.GetBytes(SOG)

            Msg.Data(4) = P(0)
            Msg.Data(5) = P(1)

            Msg.Length = 6

        Catch ex As Exception
        End Try
        Return Msg
    End Function

#End Region

#Region "129284 Navigation"
    '****************************************************************************************************************************************
    Public Function Make129284(ByVal N As DorveTix.PGNcommon.NavData) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg


        Try
            Msg.PGN = 129284
            Msg.Timestamp = 0
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Msg.Data(0) = N.SID
            Dim DTW As UInt32
            Dim P As Byte()
            ' Distance to waypoint in hundredths, unsigned 32-bit; 1852.4 gives 185240.
            DTW = N.DTW * 100
            P = System.BitConverter.GetBytes(DTW)
            Msg.Data(1) = P(0)
            Msg.Data(2) = P(1)
            Msg.Data(3) = P(2)
            Msg.Data(4) = P(3)
            ' Each flag takes two bits: BearingMag is bits 0-1, perpXd bits 2-3, CircEntered bits 4-5
            ' and CalcType bits 6-7. Each must be 0 to 3, or it carries into the next flag.
            Msg.Data(5) = N.BearingMag + (N.perpXd * 4) + (N.CircEntered * 16) + (N.CalcType * 64)
            Dim ETA As UInt32
            ' ETA is scaled by 10000 into an unsigned 32-bit value, so negative times throw.
            ETA = N.ETA * 10000
            P = System.BitConverter.GetBytes(ETA)
            Msg.Data(6) = P(0)
            Msg.Data(7) = P(1)
            Msg.Data(8) = P(2)
            Msg.Data(9) = P(3)
            Dim ETD As UInt16
            ' The estimated arrival date is copied unscaled and must fit 0 to 65535.
            ETD = N.ETdate
            P = System.BitConverter.GetBytes(ETD)
            Msg.Data(10) = P(0)
            Msg.Data(11) = P(1)
            Dim BOTD As UInt16
            ' Both bearings use steps of 1/10000, so each must lie between 0 and 6.5535.
            BOTD = N.BOTD * 10000
            P = System.BitConverter.GetBytes(BOTD)
            Msg.Data(12) = P(0)
            Msg.Data(13) = P(1)
            Dim BPTD As UInt16
            BPTD = N.BPTD * 10000
            P = System.BitConverter.GetBytes(BPTD)
            Msg.Data(14) = P(0)
            Msg.Data(15) = P(1)
            Dim LWP As UInt32
            ' The last and next waypoint IDs are written unscaled as 32-bit values.
            LWP = N.LastWPID
            P = System.BitConverter.GetBytes(LWP)
            Msg.Data(16) = P(0)
            Msg.Data(17) = P(1)
            Msg.Data(18) = P(2)
            Msg.Data(19) = P(3)

            Dim WPID As UInt32
            WPID = N.WPID
            P = System.BitConverter.GetBytes(WPID)
            Msg.Data(20) = P(0)
            Msg.Data(21) = P(1)
            Msg.Data(22) = P(2)
            Msg.Data(23) = P(3)

            Dim Wplat As Int32
            ' Units are 1e-7 degree, as in 129025.
            Wplat = N.WPlat * 10000000
            P = System.BitConverter.GetBytes(Wplat)
            Msg.Data(24) = P(0)
            Msg.Data(25) = P(1)
            Msg.Data(26) = P(2)
            Msg.Data(27) = P(3)

            Dim Wplong As Int32
            Wplong = N.WPlong * 10000000
            P = System.BitConverter.GetBytes(Wplong)
            Msg.Data(28) = P(0)
            Msg.Data(29) = P(1)
            Msg.Data(30) = P(2)
            Msg.Data(31) = P(3)

            Dim Vmg As Int16
            ' VMG is signed in hundredths, so closing and opening speeds of up to about 327 fit.
            Vmg = N.WPVMG * 100
            P = System.BitConverter.GetBytes(Vmg)
            Msg.Data(32) = P(0)
            Msg.Data(33) = P(1)

            Msg.Length = 34
        Catch ex As Exception
        End Try

        Return Msg
    End Function

#End Region

#Region "127505 Fluid Data"
    '****************************************************************************************************************************************
    Public Function Make127505(ByVal T As DorveTix.PGNcommon.FluidData) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.PGN = 127505
            Msg.Timestamp = 0
            Msg.DestAddr = 255
            Msg.Length = 0
            ReDim Msg.Data(0 To 1785)

            Dim P As Byte()
            Dim Tb As Byte
            ' Instance goes in the low four bits and Type times 16 in the high four; instance 1
            ' with Type 2 gives 33. A sum above 255 cannot fit Byte and is caught by the outer
            ' Try.
            Tb = T.instance + (T.Type * 16)
            Try
                ' Tb is widened to Int16 only to use GetBytes; P(0) then equals Tb on a
                ' little-endian host.
                P = System.BitConverter.GetBytes(CShort(Tb))
                Msg.Data(0) = P(0)

                Dim LV As UInt16
                ' Level is scaled by 250: a level of 50 gives 12500, and levels above 262.14
                ' overflow.
                LV = T.Level * 250
                P = System.BitConverter.GetBytes(LV)
                Msg.Data(1) = P(0)
                Msg.Data(2) = P(1)
                Dim Cap As UInt32
                ' Capacity is scaled by 10000 into an unsigned 32-bit value; 120 gives 1200000.
                Cap = T.Capacity * 10000
                P = System.BitConverter.GetBytes(Cap)
                Msg.Data(3) = P(0)
                Msg.Data(4) = P(1)
                Msg.Data(5) = P(2)
                Msg.Data(6) = P(3)
                'Reserved
                Msg.Data(7) = 255
                ' The inner Try catches failures after byte 0 is written, leaving Length at 0, the
                ' same outcome as a failure in the outer block.
                Msg.Length = 8

            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
        Return Msg
    End Function

#End Region

#Region "129283 Cross Track Error"
    '****************************************************************************************************************************************
    Public Function Make129283(ByVal X As DorveTix.PGNcommon.XTEdata) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg


        Try
            Msg.PGN = 129283
            Msg.Timestamp = 0
            Msg.DestAddr = 255
            ReDim Msg.Data(0 To 1785)
            Msg.Data(0) = X.SID
            ' XTEmode sits in the low bits, 48 sets two fixed bits above it and NavTerm times 64
            ' sits at the top; mode 1 with NavTerm 1 gives 1+48+64 = 113.
            Msg.Data(1) = X.XTEmode + 48 + (X.NavTerm * 64) 'x10hsn1c1
            Dim XTE As Integer
            Dim P As Byte()
            ' Cross-track error in hundredths as a signed 32-bit value; -2.5 gives -250, written
            ' as four two's-complement bytes.
            XTE = X.XTE * 100
            P = System.BitConverter.GetBytes(XTE)
            Msg.Data(2) = P(0)
            Msg.Data(3) = P(1)
            Msg.Data(4) = P(2)
            Msg.Data(5) = P(3)
            Msg.Data(6) = 255
            Msg.Data(7) = 255
            Msg.Length = 8
        Catch ex As Exception
        End Try

        Return Msg
    End Function

#End Region

#Region "126992 SystemTime"
    '**************************************************************************************************************************************** 
    Public Function Make126992(ByVal D As DorveTix.PGNcommon.Date_Time) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.PGN = 126992
            Msg.Timestamp = 0
            Msg.DestAddr = 255
            ReDim Msg.Data(0 To 1785)
            ' Only the sequence ID is read from D; the date and time come from the host clock, so
            ' two calls a moment apart give different payloads.
            Msg.Data(0) = D.SID
            Msg.Data(1) = &HF0
            Dim TS As Double
            TS = ConvertToUnixTimestamp(System.DateTime.UtcNow)
            Dim DD As UInt16
            ' TS is split on 86400: whole days go to DD and the remainder, in 0.0001 s, to TT. Int
            ' floors, so TS = 1,000,000 gives DD = 11 and TT = 496,000,000 (49,600 s).
            DD = Int(TS / 86400)
            Dim P As Byte()
            ' DD holds days since the epoch that ConvertToUnixTimestamp counts from, so a
            ' timestamp beyond 65535 days overflows UInt16.
            P = System.BitConverter.GetBytes(DD)
            Msg.Data(2) = P(0)
            Msg.Data(3) = P(1)
            Dim TT As UInt32
            TT = (TS - (DD * 86400)) * 10000
            P = System.BitConverter.GetBytes(TT)
            Msg.Data(4) = P(0)
            Msg.Data(5) = P(1)
            Msg.Data(6) = P(2)
            Msg.Data(7) = P(3)
            Msg.Length = 8


        Catch ex As Exception
        End Try
        Return Msg
    End Function

#End Region

#Region "130310 Environment"
    '**************************************************************************************************************************************** 
    Public Function make130310(ByVal E As DorveTix.PGNcommon.Environ) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg


        Try
            Msg.PGN = 130310
            Msg.Timestamp = 0
            Msg.DestAddr = 255
            ReDim Msg.Data(0 To 1785)
            Msg.Data(0) = E.SID

            Dim P As Byte()
            Dim TT As UInt16
            ' Water and ambient temperatures go out in hundredths as unsigned values, so a
            ' negative input throws and the message keeps Length 0.
            TT = E.Water * 100
            P = System.BitConverter.GetBytes(TT)
            Msg.Data(1) = P(0)
            Msg.Data(2) = P(1)
            'Ambient Temp
            TT = E.Ambient * 100
            P = System.BitConverter.GetBytes(TT)
            Msg.Data(3) = P(0)
            Msg.Data(4) = P(1)
            'Barometer
            TT = E.Bar
            P = System.BitConverter.GetBytes(TT)
            Msg.Data(5) = P(0)
            Msg.Data(6) = P(1)
            'Reserved
            Msg.Data(7) = 255


            Msg.Length = 8
        Catch ex As Exception
        End Try

        Return Msg
    End Function

#End Region

#Region "127250 Heading"
    '****************************************************************************************************************************************
    Public Function Make127250(ByVal h As DorveTix.PGNcommon.HeadingData) As DorveTix.NMEA2000_Datatypes.sN2KMsg
        Dim Msg As New DorveTix.NMEA2000_Datatypes.sN2KMsg

        Try
            Msg.PGN = 127250
            Msg.Timestamp = 0
            Msg.DestAddr = 255
            ReDim Msg.Data(0 To 1785)
            'sid

            Msg.Data(0) = h.SID

            Dim HDG As UInt16
            Dim P As Byte()
            ' Heading times 10000 must lie between 0 and 6.5535; 3.1416 gives 31416.
            HDG = h.CorrectHDG * 10000
            P = System.BitConverter.GetBytes(HDG)
            Msg.Data(1) = P(0)
            Msg.Data(2) = P(1)


            Dim DD As Int16
            ' Deviation and variation share one signed variable in the same scaling, so each may
            ' be negative down to about -3.2768.
            DD = (h.deviation * 10000)
            P = System.BitConverter.GetBytes(DD)
            Msg.Data(3) = P(0)
            Msg.Data(4) = P(1)
            DD = (h.Variation * 10000)
            P = System.BitConverter.GetBytes(DD)
            Msg.Data(5) = P(0)
            Msg.Data(6) = P(1)
            ' 252 sets the upper six bits and ref fills the low two; ref 1 gives 253, and ref
            ' above 3 would overflow the byte.
            Msg.Data(7) = 252 + h.ref

            Msg.Length = 8

        Catch ex As Exception

        End Try

        Return Msg
    End Function


#End Region


#Region "EngineCalcs"
    Public Function FuelBurn(ByVal KW As Single) As Single
        ' Multiplies power by the shared LitersPerKWH constant and divides by 1000; with that
        ' constant at 250, 100 kW gives 25.
        FuelBurn = KW * DorveTix.PGNcommon.LitersPerKWH * 0.001
    End Function

#End Region


End Module
