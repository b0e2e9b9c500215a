''' <summary>
''' Starts a WPF application on an STA thread and runs MainWindow until it closes.
''' </summary>
Module Program
    <STAThread>
    Sub Main()
        Dim app As New Application
        app.Run(New MainWindow)
    End Sub
End Module
