Imports DorveTix
Imports Xunit

Public Class DecodeTests
    <Fact>
    Public Sub ReceivedDepthPgnLandsInData2000()
        Dim msg As New NMEA2000_Datatypes.sN2KMsg With {.PGN = 128267, .Length = 8,
            .Data = New Byte() {7, &H4E, &H4, 0, 0, &HF4, &H1, &HFF}}
        PGNtoData.ExtractPGNdata(msg)
        Assert.Equal(11.02, PGNcommon.Data2000.MyDepth.depth, 6)
        Assert.Equal(0.5, PGNcommon.Data2000.MyDepth.offset, 6)
        Assert.Equal(7, PGNcommon.Data2000.MyDepth.SID)
    End Sub
End Class
