''' <summary>
''' Holds program-wide shared state, constants and helpers for NMEA 2000 message data. Data2000 and
''' MasterSender are single module-level instances, created with the module and reachable from any
''' code in the program. GetPGNbytes turns a message into a flat byte array with a fixed 15-byte
''' header followed by the payload. The Unix-time helpers convert between DateTime and seconds since
''' 1970. The structures below are plain value holders for decoded readings, and most of them carry
''' their own Timestamp.
''' </summary>
Public Module PGNcommon

    ''' <summary>
    ''' A single shared instance, so every reader and writer in the program sees the same data.
    ''' </summary>
    Public Data2000 As AllData = New AllData()
    Public MasterSender As UDPSender = New UDPSender()
    Public Const GramsPerKWH = 213
    Public Const LitersPerKWH = 0.2597560975609756

    Friend Const IsSingle = 0         'it's a single display
    Friend Const IsMaster = 1         'its the master display of two
    Friend Const IsSlave = 2          'it's the slave display of two
    Friend Const IsDemo = 3
    ''' <summary>
    ''' Approximates 2π, the number of radians in a full circle.
    ''' </summary>
    Public Const radianCircle As Double = 6.28318531


    Public Enum DCtype
        battery = 0
        alternator = 1
        convertor = 2
        solar = 3
        wind = 4
        reserved = 5
        ''' <summary>
        ''' These two codes sit at the top of the byte range, so they fit the Byte-typed DCType
        ''' field in BatDetail.
        ''' </summary>
        DataError = &HFE
        NoData = &HFF
    End Enum

    ''' <summary>
    ''' Dbytes is passed ByRef and reallocated, so any array the caller passes in is replaced rather
    ''' than filled. Each multi-byte field keeps only the low four bytes that BitConverter returns,
    ''' in BitConverter's byte order. The layout is timestamp at 0–3, PGN at 4–7, priority, source
    ''' and destination at 8–10, length at 11–14, and payload from 15 on.
    ''' </summary>
    Public Sub GetPGNbytes(ByVal PGN As NMEA2000_Datatypes.sN2KMsg, ByRef Dbytes() As Byte)
        Try
            ' The upper bound 14+Length gives Length+15 elements, which is exactly the header plus
            ' the payload. For example, Length 8 gives bound 22, so there are 23 bytes and the
            ' data occupies 15 through 22.
            ReDim Dbytes(13 + PGN.Length + 1)

            Dim btarray() As Byte = BitConverter.GetBytes(PGN.Timestamp)
            Dbytes(0) = btarray(0)
            Dbytes(1) = btarray(1)
            Dbytes(2) = btarray(2)
            Dbytes(3) = btarray(3)

            btarray = BitConverter.GetBytes(PGN.PGN)
            Dbytes(4) = btarray(0)
            Dbytes(5) = btarray(1)
            Dbytes(6) = btarray(2)
            Dbytes(7) = btarray(3)

            Dbytes(8) = PGN.Priority
            Dbytes(9) = PGN.SrcAddr
            Dbytes(10) = PGN.DestAddr

            btarray = BitConverter.GetBytes(PGN.Length)
            Dbytes(11) = btarray(0)
            Dbytes(12) = btarray(1)
            Dbytes(13) = btarray(2)
            Dbytes(14) = btarray(3)

            ' Element ix-1 of the message data goes to 14+ix. With Length 0 the loop does not run
            ' and only the header is produced.
            For ix As Integer = 1 To PGN.Length
                Dbytes(ix + 14) = PGN.Data(ix - 1)
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The seconds are added to a midnight 1 January 1970 base whose Kind is Unspecified, so the
    ''' result is not marked as UTC or local.
    ''' </summary>
    Public Function ConvertUnixTime(ByVal timestamp As Double) As DateTime
        Dim time As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, 0)
        time = time.AddSeconds(timestamp)
        Return time
    End Function

    ''' <summary>
    ''' The subtraction ignores the DateTime Kind, so a local time is treated as if it were already
    ''' on the 1970 base.
    ''' </summary>
    Public Function ConvertToUnixTimestamp(ByVal thedate As DateTime) As Double
        Dim origin As DateTime = New DateTime(1970, 1, 1, 0, 0, 0, 0)
        Dim diff As TimeSpan = thedate - origin
        ' Floor drops the fractional second toward negative infinity. For example, 1.9 seconds
        ' gives 1, and a date half a second before 1970 gives -1, not 0.
        Return Math.Floor(diff.TotalSeconds)
    End Function

    Public Structure GPSLL                       'this is the structure to be exchanged
        Public latitude As Double
        Public longitude As Double
        Public UTC As Double
        Public UTD As Integer
        Public Timestamp As DateTime
        Public Valid As Boolean
    End Structure

    Public Structure WindData
        Public SID As Byte
        Public Speed As Double
        Public RawAngle As Double
        Public CorrectAngle As Double
        Public Ref As Byte
        Public Timestamp As DateTime
    End Structure

    Public Structure BoatSpeed
        Public sid As Byte
        Public RawSpeed As Double
        Public CorrectedSpeed As Double
        Public NotUsed1 As Double
        Public SensorType As Byte
        Public Resv As UShort
        Public ODO As UInteger
        Public Timestamp As DateTime
    End Structure

    ''' <summary>
    ''' Each reading has its own time field, so water, ambient and pressure can be updated
    ''' independently of each other.
    ''' </summary>
    Public Structure Environ
        Public SID As Byte
        Public Water As Double
        Public WaterTime As DateTime
        Public Ambient As Double
        Public AmbTime As DateTime
        Public Bar As Double
        Public BarTime As DateTime
    End Structure

    Public Structure HeadingData
        Public SID As Byte
        Public RawHDG As Double
        Public CorrectHDG As Double
        Public deviation As Double
        Public Variation As Double
        Public ref As Byte
        Public Timestamp As DateTime
    End Structure

    Public Structure DepthData
        Public SID As Byte
        Public depth As Double
        Public offset As Double
        Public Timestamp As DateTime
    End Structure

    Public Structure NavData
        Public SID As Byte
        Public DTW As Double
        Public BearingMag As Byte
        Public perpXd As Byte
        Public CircEntered As Byte
        Public CalcType As Byte
        Public ETA As Double
        Public ETdate As UShort
        Public BOTD As Double
        Public BPTD As Double
        Public LastWPID As UInteger
        Public WPID As UInteger
        Public WPName As String
        Public WPlat As Double
        Public WPlong As Double
        Public WPVMG As Double
        Public Timestamp As DateTime
    End Structure

    Public Structure XTEdata
        Public SID As Byte
        Public XTEmode As Byte
        Public NavTerm As Byte
        Public XTE As Double
        Public Timestamp As DateTime
    End Structure

    Public Structure GPSCourse
        Public SID As Byte
        Public Ref As Byte
        Public COG As Double
        Public SOG As Double
        Public Timestamp As DateTime
    End Structure

    Public Structure MagVar
        Public SID As Byte
        Public Source As Byte
        Public day As UInt16
        Public Variation As Double
        Public Timestamp As DateTime
    End Structure

    Public Structure Date_Time
        Public SID As Byte
        Public Source As Byte
        Public timestamp As DateTime
    End Structure

    Public Structure BoatAttitude
        Public SID As Byte
        Public Yaw As Double
        Public Pitch As Double
        Public Roll As Double
        Public Timestamp As DateTime
    End Structure

    Public Structure EngData
        Public EngNum As Byte
        Public RPM As Double
        Public RPMTimestamp As DateTime
        Public Boost As Double
        Public Tilt As Integer
        Public OilPress As Double
        Public OilTemp As Double
        Public EngineTemp As Double
        Public Voltage As Double
        Public FuelRate As Double
        Public RunTime As Long
        Public CoolantPress As Double
        Public FuelPress As Double
        Public Status1 As UInt16
        Public Status2 As UInt16
        Public pctLoad As Integer
        Public pctTorque As Integer
        Public Timestamp As DateTime
    End Structure

    Public Structure GenInstance
        Public LineNum As Byte
        Public WaveForm As Byte
        Public Voltage As Double
        Public Current As Double
        Public Freq As Double
        Public BreakSize As Double
        Public PowerW As Double
        Public VAR As Double
        Public PowerFactor As Double
        Public Timestamp As DateTime
    End Structure

    ''' <summary>
    ''' As a structure field, Lines starts as Nothing and has to be allocated before use. Numlines
    ''' is stored separately and is not tied to the array length by this code.
    ''' </summary>
    Public Structure GenStatus
        Public Instance As Byte
        Public Numlines As Byte
        ''' <summary>
        ''' Each element holds one line's electrical readings together with its own timestamp.
        ''' </summary>
        Public Lines() As GenInstance
        Public Timestamp As DateTime
    End Structure

    Public Structure FluidData
        Public instance As Byte
        Public Type As Byte
        Public Name As String
        Public Level As Double
        Public Capacity As Double
        Public Timestamp As DateTime
    End Structure

    Public Structure BatStatus
        Public Instance As Byte
        Public Voltage As Double
        Public Current As Double
        Public TempK As Double
        Public SID As Byte
        Public Timestamp As DateTime
    End Structure

    Public Structure InvertStatus
        Public Instance As Byte
        Public ACinstance As Byte
        Public DCinstance As Byte
        Public State As Byte
        Public Enabled As Byte
        Public Timestamp As DateTime
    End Structure

    ''' <summary>
    ''' DCType is a Byte, so it can hold the DCtype values, including DataError and NoData.
    ''' </summary>
    Public Structure BatDetail
        Public SID As Byte
        Public DCInst As Byte
        Public DCType As Byte
        Public Charge As Integer
        Public Health As Integer
        Public TimeRemaining As Integer
        Public ACripple As Integer
        Public Timestamp As DateTime
    End Structure

End Module
