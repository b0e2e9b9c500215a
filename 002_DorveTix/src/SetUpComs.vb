' Keeps one shared NMEA 0183 log file. Start0183Log opens it and starts a one-second timer, and
' Write0183Log appends lines under logLock. The timer stops this log and calls get2000.Stop2000Log
' after 61 ticks.
Imports System.IO

Public Module SetUpComs
    Public log0183 As Boolean = False
    Friend MasterSlave As Integer
    Private writer0183 As StreamWriter
    Friend WithEvents LogTimer As New Timers.Timer
    Private elapsetime As Integer
    Private logLock As New Object
    Public Sub SetMasterSlave(ByVal MSL As Integer)
        MasterSlave = MSL
    End Sub
    Public Sub Stop0183Log()
        ' The lock keeps Write0183Log from writing while the writer is closing, and log0183 is
        ' checked so that a writer never opened is not touched.
        SyncLock logLock
            If log0183 Then
                writer0183.Close()
            End If
            log0183 = False
        End SyncLock
        LogTimer.Enabled = False
    End Sub
    Public Sub Start0183Log(ByVal logfile As String)
        writer0183 = New StreamWriter(logfile)
        log0183 = True
        elapsetime = 0
        LogTimer.Interval = 1000
        LogTimer.Enabled = True
    End Sub
    Public Sub Write0183Log(ByVal n As String)
        SyncLock logLock
            If log0183 Then
                writer0183.WriteLine(n)
            End If
        End SyncLock
    End Sub
    Private Sub LogTimer_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles LogTimer.Elapsed
        elapsetime = elapsetime + 1
        ' elapsetime is reset by Start0183Log and counts 1000 ms ticks, so the test first passes
        ' on tick 61, about 61 seconds after the start.
        If elapsetime > 60 Then
            elapsetime = 0
            Stop0183Log()
            get2000.Stop2000Log()

        End If
    End Sub
End Module
