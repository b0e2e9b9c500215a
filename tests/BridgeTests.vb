Imports System.IO
Imports DorveTix
Imports QuavaNix
Imports Xunit

Public Class BridgeTests
    <Fact>
    Public Sub MakeAll0183PGNSendsFreshDataToUdpAndWaypointsToTheGateway()
        Dim bus As String = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("ACOMMS_BUS_FILE", bus)
        Try
            Using udp As New UdpCatch
                Dim d As New AllData
                d.MyGPSLL = New PGNcommon.GPSLL With {.latitude = 37.5, .longitude = -122.25, .Timestamp = Date.UtcNow}
                d.MyDepth = New PGNcommon.DepthData With {.depth = 11.5, .Timestamp = Date.UtcNow}
                d.MyNavData = New PGNcommon.NavData With {.WPID = 4, .DTW = 2.5, .Timestamp = Date.UtcNow}
                d.MyHeading.Timestamp = Date.UtcNow.AddMinutes(-5) ' expired, as are the never-set environ, speed and wind
                ' MasterSender aims at loopback on the catcher's base port; UdpCatch also listens
                ' on the two ports after it, so every copy of each datagram finds an open port.
                PGNcommon.MasterSender.IPstring = "127.0.0.1"
                PGNcommon.MasterSender.PortNum = udp.Port
                ' Waypoint data goes out over UDP and is also passed to the gateway, so it shows
                ' up in both checks below.
                Make0183.MakeAll0183PGN(d, 10)
                ' An end marker (PGN 0) after the bridge's datagrams: all before it have arrived with it.
                Dim marker() As Byte = Nothing
                PGNcommon.GetPGNbytes(New NMEA2000_Datatypes.sN2KMsg With {.Data = {}}, marker)
                PGNcommon.MasterSender.SendBytes(marker)
                Dim pgns As New List(Of Integer)
                Dim b() As Byte = Nothing
                ' Each datagram carries its PGN as an Int32 at byte offset 4. The loop stops at
                ' the PGN 0 marker, or after 5 s with no datagram, so a lost marker fails the
                ' comparison instead of hanging the test.
                Do While udp.Got(0).TryTake(b, 5000) AndAlso BitConverter.ToInt32(b, 4) <> 0
                    pgns.Add(BitConverter.ToInt32(b, 4))
                Loop
                ' The expected list has no heading, environment, speed or wind PGN, so those
                ' expired or unset inputs must send nothing. 129283 and 129284 both come from the
                ' one NavData.
                Assert.Equal({129025, 129026, 126992, 128267, 129283, 129284}, pgns.ToArray())
                ' Only the two waypoint PGNs may reach the bus file; the first space-separated
                ' field of each line is the PGN.
                Assert.Equal({"129283", "129284"}, File.ReadAllLines(bus).Select(Function(l) l.Split(" "c)(0)).ToArray())
            End Using
        Finally
            Environment.SetEnvironmentVariable("ACOMMS_BUS_FILE", Nothing)
            File.Delete(bus)
        End Try
    End Sub
End Class
