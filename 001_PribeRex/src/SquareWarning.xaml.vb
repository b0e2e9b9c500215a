' Shows engine warnings for the port or starboard engine in a label, cycling through them on a
' one-second timer. Setting Data copies the chosen side's status words into a Warnings collection,
' so DataSource should be set before Data. When warnings exist, Data starts the timer and its
' Elapsed handler steps through them. When none exist, the label shows the tachometer label of a
' running engine instead. The handler keeps its place in static counters that persist between
' ticks.
Imports System.Timers
Imports System.Windows.Threading
Imports PribeRex.Common

''' <summary>
''' Interaction logic for SquareWarning.xaml
''' </summary>
Partial Public Class SquareWarning
    Inherits System.Windows.Controls.UserControl

    Private isnight As Boolean = False
    Private MyWarnings As New Warnings
    Private WithEvents WarnTimer As New Timers.Timer
    Private myDataType As Integer = IS_Warning
    Private mydata As Idata = Nothing
    ''' <summary>
    ''' 0 and 1 select port status and RPM, and 2 selects starboard; other values leave the warnings
    ''' as they were when Data is set.
    ''' </summary>
    Private MyDataSource As Integer

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property DataType() As Integer
        Get
            Return myDataType
        End Get

        Set(ByVal value As Integer)
            myDataType = value
        End Set

    End Property

    Public Property Data() As Idata
        Get
            Return mydata
        End Get

        Set(ByVal value As Idata)
            mydata = value
            Select Case MyDataSource
                Case 0, 1
                    'get port status
                    MyWarnings.EngStatus1 = mydata.Status1Port
                    MyWarnings.EngStatus2 = mydata.Status2Port

                Case 2
                    'get stbd status
                    MyWarnings.EngStatus1 = mydata.Status1Stbd
                    MyWarnings.EngStatus2 = mydata.Status2Stbd
            End Select

            ' A nonzero count from the status words just assigned hands the display over to the
            ' timer.
            If MyWarnings.Count > 0 Then
                WarnTimer.Enabled = True
            Else
                WarnTimer.Enabled = False
                WarnLabel.WarningActive = False
                ' With no warnings, the label names the side only when that side's RPM is
                ' positive; for example, source 2 with RPMStbd at zero gives an empty label.
                If mydata.RPMStbd > 0.0# And MyDataSource = 2 Then
                    WarnLabel.Warning = My.Resources.strings.Tach_StbdLabel
                ElseIf mydata.RPMPort > 0.0# And MyDataSource < 2 Then
                    WarnLabel.Warning = My.Resources.strings.Tach_PortLabel
                Else
                    WarnLabel.Warning = ""
                End If
            End If
        End Set
    End Property

    Public Property DataSource() As Integer
        Get
            Return MyDataSource
        End Get
        Set(ByVal value As Integer)
            MyDataSource = value
        End Set
    End Property

    ''' <summary>
    ''' Elapsed comes from System.Timers, not the dispatcher. Each warning is shown from index Count
    ''' down to 1, and then it wraps back to Count.
    ''' </summary>
    Private Sub WarnTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles WarnTimer.Elapsed

        ' These static locals belong to this instance and carry the cycle position from one tick
        ' to the next.
        Static WarningIndex As Integer = 0
        Static LastWarnLabelCount As Integer = 0

        Static Iterations As Integer = 0
        Dim currentWarningCount As Integer = 0

        currentWarningCount = MyWarnings.Count()


        ' A change in the warning count restarts the cycle at the highest index, so the index
        ' never points past a shrunk collection.
        If currentWarningCount <> LastWarnLabelCount Then
            Iterations = 0
        End If


        If currentWarningCount > 0 Then

            If Iterations = 0 Then
                WarningIndex = MyWarnings.Count()
            End If
            Iterations += 1

        Else
            Iterations = 0
            WarnLabel.WarningActive = False
            ' With no warnings, the port label is shown whatever DataSource or RPM is.
            WarnLabel.Warning = My.Resources.strings.Tach_PortLabel

            LastWarnLabelCount = 0
            Exit Sub

        End If
        'tick <= 2: warning active
        'tick = 3: warning inactive

        If Iterations < 3 Then
            ' Trace: the first warning is active on ticks 1 and 2 and off on 3 and 4. Because tick
            ' 4 resets Iterations to 1 and the next tick raises it to 2, each later warning is
            ' active for one tick and off for two.
            WarnLabel.Warning = MyWarnings.Item(WarningIndex)
            WarnLabel.WarningActive = True
        Else
            WarnLabel.WarningActive = False
        End If

        'tick = 4: move to the next warning and put 1 back in tick
        If Iterations = 4 Then
            WarningIndex -= 1
            ' With Count 3, the index goes 3, 2, 1 and then wraps to 3.
            If WarningIndex = 0 Then

                WarningIndex = MyWarnings.Count()
            End If

            Iterations = 1
        End If

        ' Saved so the next tick can detect a change in count.
        LastWarnLabelCount = currentWarningCount

    End Sub

    Private Sub SquareWarning_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded

        WarnTimer.Enabled = False
        ' Each tick is one second. The timer stays off until Data finds warnings.
        WarnTimer.Interval = 1000

    End Sub

    Public Property NightMode() As Boolean
        Set(ByVal value As Boolean)
            isnight = value

            ' The label gets the same mode, while isnight only backs the getter.
            WarnLabel.NightMode = value

        End Set
        Get
            Return isnight
        End Get
    End Property
End Class
