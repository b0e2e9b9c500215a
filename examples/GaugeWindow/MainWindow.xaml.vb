Imports PribeRex

''' <summary>
''' Hosts a few PribeRex controls in a BigBorder frame and feeds them a value. The licence is not
''' activated here, so the licensed gauges (WindGauge among them) stay undrawn.
''' </summary>
Class MainWindow
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        GaugeSetup.SetTempHigh(EngineTemp, "Engine", True)
        EngineTemp.NeedleValue = 88
        Wind.BoatSpeed = 6.2
        Wind.AWS = 14.5
        Wind.AWA = 42
    End Sub
End Class
