Imports System.IO
Imports DorveTix
Imports Xunit

Public Class SerialTests
    <Fact>
    Public Sub Nmea0183LogHoldsOnlyWhatIsWrittenWhileItRuns()
        Dim logfile As String = Path.GetTempFileName()
        Try
            ' The old content shows that starting the log replaces the file's earlier text.
            File.WriteAllText(logfile, "old" & vbCrLf)
            ' This line is written before the log starts, so it must not reach the file.
            SetUpComs.Write0183Log("before")
            SetUpComs.Start0183Log(logfile)
            SetUpComs.Write0183Log("$GPGLL,a")
            SetUpComs.Write0183Log("$GPGLL,b")
            SetUpComs.Stop0183Log()
            SetUpComs.Write0183Log("after")
            ' Only the two lines written between start and stop remain; "old", "before" and
            ' "after" are all absent.
            Assert.Equal({"$GPGLL,a", "$GPGLL,b"}, File.ReadAllLines(logfile))
        Finally
            File.Delete(logfile)
        End Try
    End Sub

    <Fact>
    Public Sub SerialOutSendsLinesThroughThePortAndLogsThem()
        Dim logfile As String = Path.GetTempFileName()
        Try
            Using pty As New PtyPair(60)
                Dim s As New SerialOut
                s.OpenPort("/dev/ttyUSB59", 4800) ' no such port
                ' Opening a port that is not there leaves the port closed and throws nothing.
                Assert.False(s.IsOpen)
                Assert.True(GetSerial.SerialExists(pty.Port))
                s.OpenPort(pty.Port, 4800)
                Assert.True(s.IsOpen)
                SetUpComs.Start0183Log(logfile)
                s.Send("$IIXDR,A,1")
                s.Send("$IIXDR,A,2")
                SetUpComs.Stop0183Log()
                ' Closing the port sets IsOpen back to False.
                s.close()
                Assert.False(s.IsOpen)
                ' The other end of the pty receives each sent line in the order sent.
                Assert.Equal({"$IIXDR,A,1", "$IIXDR,A,2"}, pty.ReadUntil("$IIXDR,A,2"))
                ' Each logged line is prefixed with the port name and " out: ".
                Assert.Equal({pty.Port & " out: $IIXDR,A,1", pty.Port & " out: $IIXDR,A,2"}, File.ReadAllLines(logfile))
            End Using
        Finally
            File.Delete(logfile)
        End Try
    End Sub
End Class
