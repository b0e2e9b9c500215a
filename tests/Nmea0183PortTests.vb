Imports DorveTix
Imports QuavaNix
Imports Xunit

Public Class Nmea0183PortTests
    <Fact>
    Public Sub Send0183AndPerformanceSentencesReachBothPorts()
        ' No timestamps are set, and the expected IDs include wind, water temperature and speed
        ' sentences that d has no values for. So send0183 emits each of its sentences whether or
        ' not the data is set.
        Dim d As New AllData
        d.MyGPSLL = New PGNcommon.GPSLL With {.latitude = 37.5, .longitude = -122.25}
        d.MyDepth = New PGNcommon.DepthData With {.depth = 11.5, .offset = 0.5}
        Dim perf As New PribeRex.common.Idata With {.PolarTarget = 6.5, .Eff = 90, .Speedunits = "Knots",
            .COG = 90, .SOG = 5, .STW = 4, .HDG = 90, .VMG = 5, .Heel = 12}
        Dim ids() As String = {"GPGLL", "GPRMC", "IIMWV", "IIMTW", "VWVHW", "HCHDG", "SDDPT", "PBGTBS", "IIVDR", "IIVPW", "IIXDR"}
        ' Pairs 61 and 62 create /dev/ttyUSB61 and /dev/ttyUSB62 as the two output ports.
        Using p1 As New PtyPair(61), p2 As New PtyPair(62)
            Try
                For Each sendHDG As Boolean In {False, True}
                    Make0183.send0183(d, p1.Port, 4800, p2.Port, 4800, sendHDG)
                    Make0183.SendTBS(perf, p1.Port, 4800, p2.Port, 4800)
                    Make0183.SendVDR(perf, p1.Port, 4800, p2.Port, 4800)
                    Make0183.SendVPW(perf, p1.Port, 4800, p2.Port, 4800)
                    Make0183.SendXDR(perf, p1.Port, 4800, p2.Port, 4800)
                    For Each pty As PtyPair In {p1, p2}
                        ' IIXDR comes last in the expected order, so reading up to it consumes
                        ' exactly one pass's output before the next pass sends.
                        Dim got() As String = pty.ReadUntil("$IIXDR")
                        Assert.All(got, Sub(s) Assert.True(ChecksumOk(s), s))
                        ' S2 always gets HDG, S1 only when sendHDG.
                        Dim want() As String = If(pty Is p1 AndAlso Not sendHDG, ids.Where(Function(i) i <> "HCHDG").ToArray(), ids)
                        ' The comparison is on the ordered list of talker+sentence IDs, so the
                        ' arrival order is part of what is tested.
                        Assert.Equal(want, got.Select(Function(s) s.Substring(1, s.IndexOf(","c) - 1)).ToArray())
                        Dim bodies() As String = got.Select(Function(s) s.Split("*"c)(0)).ToArray()
                        Assert.Contains("$PBGTBS,6.5,N,90.0", bodies)
                        ' VMG 5 kn is given in knots and in m/s: 5 × 0.5144 = 2.572, rounded to
                        ' 2.57.
                        Assert.Contains("$IIVPW,5.00,N,2.57,M", bodies)
                        Assert.Contains("$IIXDR,A,12.0,D,HEEL", bodies)
                    Next
                Next
            Finally
                ' Close0183 runs in Finally, inside the Using, so the serial ports are released
                ' before PtyPair.Dispose kills socat.
                Make0183.Close0183()
            End Try
        End Using
    End Sub
End Class
