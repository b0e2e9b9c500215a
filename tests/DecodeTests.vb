Imports DorveTix
Imports Xunit

Public Class DecodeTests
    <Fact>
    Public Sub ReceivedDepthPgnLandsInData2000()
        ' These eight payload bytes match the bus line GatewayTests expects from Make128267 for
        ' depth 11.02, offset 0.5 and SID 7, so builder and decoder are checked against the same
        ' bytes.
        Dim msg As New NMEA2000_Datatypes.sN2KMsg With {.PGN = 128267, .Length = 8,
            .Data = New Byte() {7, &H4E, &H4, 0, 0, &HF4, &H1, &HFF}}
        PGNtoData.ExtractPGNdata(msg)
        ' ExtractPGNdata returns nothing; it writes into the shared PGNcommon.Data2000, which all
        ' the decode tests read.
        Assert.Equal(11.02, PGNcommon.Data2000.MyDepth.depth, 6)
        Assert.Equal(0.5, PGNcommon.Data2000.MyDepth.offset, 6)
        Assert.Equal(7, PGNcommon.Data2000.MyDepth.SID)
    End Sub

    <Fact>
    Public Sub HeadingKeepsItsVariationWhenTheFieldIsNotAvailable()
        Dim msg As New NMEA2000_Datatypes.sN2KMsg With {.PGN = 127250, .Length = 8,
            .Data = New Byte() {1, &H10, &H27, 0, 0, 0, &H1, &HFD}}
        PGNtoData.ExtractPGNdata(msg)
        Assert.Equal(0.0256, PGNcommon.Data2000.MyHeading.Variation, 6)
        ' The second message changes the SID and the variation field. The heading must still be
        ' read, while the variation keeps the value set by the first message.
        msg.Data = New Byte() {2, &H10, &H27, 0, 0, &HFF, &H7F, &HFD}
        PGNtoData.ExtractPGNdata(msg)
        Assert.Equal(1.0, PGNcommon.Data2000.MyHeading.RawHDG, 6)
        Assert.Equal(0.0256, PGNcommon.Data2000.MyHeading.Variation, 6)
    End Sub
End Class
