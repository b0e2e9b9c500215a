Imports DorveTix
Imports QuavaNix

''' <summary>
''' The host's part in a few lines: builds PGNs, decodes them into Data2000, prints the NMEA 0183
''' sentences made from that data and sends the PGNs over UDP to the host and port given.
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length <> 2 OrElse Not Integer.TryParse(args(1), port) OrElse port < 1 OrElse port > 65535 Then
            Console.WriteLine("usage: NmeaConsole.exe <host> <port>")
            Return 2
        End If

        Dim sender As New UDPSender With {.IPstring = args(0), .PortNum = port}
        Dim pgns As New List(Of NMEA2000_Datatypes.sN2KMsg) From {
            MakePGN.Make129025(New PGNcommon.GPSLL With {.latitude = 50.8, .longitude = -1.3}),
            MakePGN.Make129026(New PGNcommon.GPSCourse With {.COG = 1.2, .SOG = 3.1}),
            MakePGN.Make127250(New PGNcommon.HeadingData With {.CorrectHDG = 1.1, .Variation = -0.02}),
            MakePGN.Make128259(New PGNcommon.BoatSpeed With {.CorrectedSpeed = 2.9}),
            MakePGN.Make128267(New PGNcommon.DepthData With {.depth = 8.4, .offset = 0.5}),
            MakePGN.Make130306(New PGNcommon.WindData With {.Speed = 6.2, .CorrectAngle = 0.7})}

        Dim bytes(-1) As Byte
        For Each pgn In pgns
            PGNtoData.ExtractPGNdata(pgn)
            PGNcommon.GetPGNbytes(pgn, bytes)
            sender.SendBytes(bytes)
        Next

        ' The decoders keep raw values; here the corrected ones are the raw ones.
        Dim data As AllData = PGNcommon.Data2000
        data.MyHeading.CorrectHDG = data.MyHeading.RawHDG
        data.MyBoatSpeed.CorrectedSpeed = data.MyBoatSpeed.RawSpeed
        data.MyWind.CorrectAngle = data.MyWind.RawAngle
        For Each sentence In {Make0183.GLL0183(data.MyGPSLL), Make0183.RMC0183(Date.UtcNow, data.MyGPSLL, data.MyGPSCourse, data.MyMagVar),
                              Make0183.HDG0183(data), Make0183.VHW0183(data), Make0183.DPT0183(data), Make0183.MWV0183(data)}
            Console.WriteLine(sentence)
        Next
        Console.WriteLine($"sent {pgns.Count} PGNs to {args(0)}:{port}")
        Return 0
    End Function
End Module
