Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports DorveTix
Imports Xunit

''' <summary>
''' A socat pty pair: one end linked as /dev/ttyUSB(n), where Mono's SerialPort finds it, the far
''' end read here (Mono never raises DataReceived).
''' </summary>
Public NotInheritable Class PtyPair
    Implements IDisposable
    Public ReadOnly Port As String
    Private ReadOnly farEnd As String
    Private ReadOnly socat As Process
    Private ReadOnly reader As FileStream
    Private ReadOnly lines As New BlockingCollection(Of String)

    Public Sub New(n As Integer)
        Port = "/dev/ttyUSB" & n
        farEnd = Path.Combine(Path.GetTempPath(), "ptyfar" & n)
        socat = Process.Start("socat", $"pty,raw,echo=0,link={Port} pty,raw,echo=0,link={farEnd}")
        Dim until As Date = Date.UtcNow.AddSeconds(5)
        Do Until File.Exists(Port) AndAlso File.Exists(farEnd)
            If Date.UtcNow > until Then socat.Kill() : Throw New TimeoutException("socat made no pty pair")
            Thread.Sleep(10)
        Loop
        reader = New FileStream(farEnd, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        Dim pump As New Thread(AddressOf ReadLines) With {.IsBackground = True}
        pump.Start()
    End Sub

    Private Sub ReadLines()
        Dim pending As String = ""
        Dim buf(255) As Byte
        Try
            Do
                Dim n As Integer = reader.Read(buf, 0, buf.Length)
                If n = 0 Then Exit Do
                pending &= Text.Encoding.ASCII.GetString(buf, 0, n)
                Dim i As Integer = pending.IndexOf(vbCrLf)
                Do While i >= 0
                    lines.Add(pending.Substring(0, i))
                    pending = pending.Substring(i + 2)
                    i = pending.IndexOf(vbCrLf)
                Loop
            Loop
        Catch ex As Exception ' the pty closes under the read when socat ends
        End Try
    End Sub

    ''' <summary>The lines that reached the far end, up to and including the first one starting
    ''' with last; waits at most 5 s for it.</summary>
    Public Function ReadUntil(last As String) As String()
        Dim got As New List(Of String)
        Dim line As String = Nothing
        Do While lines.TryTake(line, 5000)
            got.Add(line)
            If line.StartsWith(last) Then Exit Do
        Loop
        Return got.ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        socat.Kill()
        socat.WaitForExit()
        reader.Dispose()
        File.Delete(Port)
        File.Delete(farEnd)
    End Sub
End Class

''' <summary>
''' UDPListens on Port, Port + 1 and Port + 2, the three ports UDPSender sends each packet to, so
''' that no copy meets a closed port, whose refusal would fail the sender's next send. Got(i) holds
''' the datagrams that reached Port + i.
''' </summary>
Public NotInheritable Class UdpCatch
    Implements IDisposable
    Public ReadOnly Port As Integer = FreeUdpPort()
    Public ReadOnly Got() As BlockingCollection(Of Byte()) = {New BlockingCollection(Of Byte()), New BlockingCollection(Of Byte()), New BlockingCollection(Of Byte())}
    Private ReadOnly listeners As New List(Of UDPListen)

    Public Sub New()
        For i As Integer = 0 To 2
            Dim l As New UDPListen With {.PortNum = Port + i}
            Dim g As BlockingCollection(Of Byte()) = Got(i)
            AddHandler l.GotData, Sub() g.Add(l.DataBytes)
            Assert.True(l.Start())
            listeners.Add(l)
        Next
    End Sub

    ''' <summary>A port free with the two after it, so that no UDPListen.Start reaches its "all
    ''' ports in use" message box.</summary>
    Friend Shared Function FreeUdpPort() As Integer
        For p As Integer = 47000 To 48000 Step 3
            Try
                Using a As New UdpClient(p), b As New UdpClient(p + 1), c As New UdpClient(p + 2)
                End Using
                Return p
            Catch ex As SocketException
            End Try
        Next
        Throw New InvalidOperationException("no free UDP ports")
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each l As UDPListen In listeners
            l.ShutDown()
        Next
    End Sub
End Class

Public Module IoSupport
    ''' <summary>True when the NMEA 0183 sentence ends in the checksum of its body.</summary>
    Public Function ChecksumOk(sentence As String) As Boolean
        Dim star As Integer = sentence.LastIndexOf("*"c)
        Dim cs As Integer = 0
        If star < 1 Then Return False
        For Each c As Char In sentence.Substring(1, star - 1)
            cs = cs Xor AscW(c)
        Next
        Return sentence.StartsWith("$") AndAlso sentence.Substring(star + 1) = cs.ToString("X2")
    End Function
End Module
