Imports System.IO
Imports DorveTix
Imports Xunit

Public Class GatewayTests
    <Fact>
    Public Sub Send2000PutsTheBuiltPgnOnTheBus()
        Dim bus As String = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("ACOMMS_BUS_FILE", bus)
        Try
            ' Send2000 appends one line to the bus file: the PGN, three fields that this test
            ' fixes as 3 0 255, the length 8, then the payload bytes in hex.
            get2000.Send2000(QuavaNix.MakePGN.Make128267(New PGNcommon.DepthData With {.SID = 7, .depth = 11.02, .offset = 0.5}))
            Assert.Equal({"128267 3 0 255 8 074E040000F401FF"}, File.ReadAllLines(bus))
        Finally
            Environment.SetEnvironmentVariable("ACOMMS_BUS_FILE", Nothing)
            File.Delete(bus)
        End Try
    End Sub
End Class
