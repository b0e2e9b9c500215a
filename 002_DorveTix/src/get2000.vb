''' <summary>
''' The NMEA 2000 gateway: messages are written through the gateway DLL, which is opened on the
''' first port it reports available, the first time a message is sent.
''' </summary>
Public Module get2000
    Private Const GatewayBaud As Integer = 115200
    Private GatewayHandle As Integer = 0

    Public Sub Send2000(ByVal msg As NMEA2000_Datatypes.sN2KMsg)
        If GatewayHandle = 0 Then OpenGateway()
        If GatewayHandle <> 0 Then ACommsN2K_Write(GatewayHandle, msg)
    End Sub

    Public Sub Stop2000Log()
        If GatewayHandle <> 0 Then ACommsLog_Enable(GatewayHandle, "", 0)
    End Sub

    Private Sub OpenGateway()
        Dim ports As New sPortEnum
        Dim handle As Integer
        ReDim ports.Ports(255)
        ReDim ports.PortStatus(255)
        If ACommsEnumerateSerialPorts(ports) <> 0 Then Exit Sub
        For i As Integer = 0 To CInt(ports.Size) - 1
            If ports.PortStatus(i) = PortEnumStatus_t.ACPES_Available Then
                If ACommsCreate(handle) = 0 AndAlso ACommsOpen(handle, CInt(ports.Ports(i)), GatewayBaud) = 0 Then GatewayHandle = handle
                Exit Sub
            End If
        Next
    End Sub
End Module
