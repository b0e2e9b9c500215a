Imports System.Collections.Concurrent
Imports System.Net.Sockets
Imports DorveTix
Imports Xunit

Public Class UdpTests
    <Fact>
    Public Sub PackedPgnReachesAllThreePorts()
        Using udp As New UdpCatch
            Dim msg As New NMEA2000_Datatypes.sN2KMsg With {.Timestamp = 5, .PGN = 128267, .Priority = 3,
                .DestAddr = 255, .Length = 3, .Data = New Byte() {7, 8, 9}}
            Dim bytes() As Byte = Nothing
            PGNcommon.GetPGNbytes(msg, bytes)
            ' The sender targets the loopback address at the catcher's port.
            Dim sender As New UDPSender With {.IPstring = "127.0.0.1", .PortNum = udp.Port}
            sender.SendBytes(bytes)
            For Each got In udp.Got
                Dim d() As Byte = Nothing
                ' The 5000 ms timeout makes a lost datagram fail the test instead of hanging it.
                Assert.True(got.TryTake(d, 5000))
                ' The timestamp 5 and PGN 128267 (0x01F50B) appear as little-endian four-byte
                ' values, and the data bytes 7, 8, 9 come last.
                Assert.Equal(New Byte() {5, 0, 0, 0, &HB, &HF5, 1, 0, 3, 0, 255, 3, 0, 0, 0, 7, 8, 9}, d)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub IPhoneSenderSendsTheBytes()
        Using udp As New UdpCatch
            ' IPhoneSender passes the given bytes through unchanged, with no packing.
            Dim phone As New IPhoneSender With {.IPstring = "127.0.0.1", .PortNum = udp.Port}
            phone.SendBytes(New Byte() {1, 2, 3})
            Dim d() As Byte = Nothing
            Assert.True(udp.Got(0).TryTake(d, 5000))
            Assert.Equal(New Byte() {1, 2, 3}, d)
        End Using
    End Sub

    <Fact>
    Public Sub ListensAgainOnItsPortAfterShutDown()
        ' The same port is reused every round, so each Start must bind again after the previous
        ' ShutDown.
        Dim port As Integer = UdpCatch.FreeUdpPort()
        Dim listen As New UDPListen With {.PortNum = port}
        Dim got As New BlockingCollection(Of Byte())
        ' The handler copies DataBytes into a blocking queue so the test thread can wait for each
        ' datagram.
        AddHandler listen.GotData, Sub() got.Add(listen.DataBytes)
        Using sender As New UdpClient()
            For round As Byte = 1 To 3
                Assert.True(listen.Start())
                ' The one-byte payload equals the round number, which shows that the datagram came
                ' from this round.
                sender.Send({round}, 1, "127.0.0.1", port)
                Dim d() As Byte = Nothing
                Assert.True(got.TryTake(d, 5000), "round " & round)
                Assert.Equal({round}, d)
                listen.ShutDown()
            Next
        End Using
    End Sub
End Class
