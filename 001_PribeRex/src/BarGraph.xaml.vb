' Draws a vertical level gauge: a bar sized inside a fixed 1000-unit-tall space, a scale of ticks
' and labels, and a draggable handle. Range, division and night-mode setters mark the scale dirty
' and call MakeDial, which redraws only once Tics has real height, so LayoutUpdated retries it.
' Dragging on BackRect sets Level from the pointer and raises LevelChanged on release.
Imports System.Windows
Imports System.Windows.Media

Public Class BarGraph

    Dim myLevel As Single = 0.0
    Dim myAlarmLow As Single = 0.0
    Dim MyAlarmHigh As Single = 100.0
    Dim myBack As Color = Colors.Black
    Dim myColor As Color = Colors.Blue
    Dim isNight As Boolean = False
    Dim Major As Integer = 10
    Dim Minor As Integer = 2
    Dim Mymin As Single = 0.0
    Dim MyMax As Single = 100.0
    ''' <summary>
    ''' Dirty flag for the scale: set by every setter that changes its geometry or colour, cleared
    ''' at the end of a completed MakeDial.
    ''' </summary>
    Dim UpdateFirst As Boolean = True
    Dim myformat As String = "0"
    Dim MyLabelText As String = "Tank"
    Dim MyScaleText As String = "% Full"
    Dim Hshow As Boolean = True
    ''' <summary>
    ''' True during a mouse drag so the Level setter leaves the handle where the pointer put it.
    ''' </summary>
    Dim HandleChange As Boolean = False

    ''' <summary>
    ''' Raised only when the left button is released over BackRect, not when Level is assigned in
    ''' code.
    ''' </summary>
    Public Event LevelChanged()

    Public Property ShowHandle() As Boolean
        Get

            ShowHandle = Hshow
            If Hshow Then
                Handle.Opacity = 1.0
            Else
                Handle.Opacity = 0
            End If

        End Get
        Set(ByVal Value As Boolean)
            Hshow = Value
            If Hshow Then
                Handle.Opacity = 1.0
            Else
                Handle.Opacity = 0
            End If

        End Set

    End Property


    Public Property LabelText() As String
        Get

            LabelText = MyLabelText


        End Get
        Set(ByVal Value As String)
            MyLabelText = Value
            MyLabel.ShowText = Value

        End Set

    End Property
    Public Property ScaleText() As String
        Get

            ScaleText = MyScaleText


        End Get
        Set(ByVal Value As String)


            MyScaleText = Value
            Scale.ShowText = Value

        End Set

    End Property

    Public Property Level() As Single
        Get
            Level = myLevel

        End Get

        Set(ByVal Value As Single)
            Dim MHand As Thickness


            ' Clamping to the current range keeps the bar height between 0 and 1000.
            If (Value > MyMax) Then Value = MyMax
            If (Value < Mymin) Then Value = Mymin


            myLevel = Value

            ' Example: range 0 to 100 and value 25 give a height of 250 and a top margin of 750,
            ' so the bar stays anchored to the bottom.
            Glevel.Height = (Value - Mymin) * 1000 / (MyMax - Mymin)

            Dim temp As New Thickness


            temp.Left = 0
            temp.Top = 1000 - Glevel.Height
            Glevel.Margin = temp
            ' The alarm test is strict, so a value equal to either limit keeps the normal colour.
            If (Value > MyAlarmHigh Or Value < myAlarmLow) Then
                GlevelColor.Color = Colors.Red
            Else
                GlevelColor.Color = myColor
            End If

            If (Not HandleChange) Then
                If (Hshow) Then
                    ' Centres the handle vertically on the top edge of the bar.
                    MHand.Top = temp.Top - 0.5 * Handle.Height
                    MHand.Left = -20
                    Handle.Margin = MHand
                End If

            End If

        End Set
    End Property

    Public Property AlarmLow() As Single
        Get
            AlarmLow = myAlarmLow

        End Get
        Set(ByVal Value As Single)
            ' Alarm limits are clamped to the range at the time they are set and are not adjusted
            ' when MinLevel or MaxLevel change later.
            If (Value > MyMax) Then Value = MyMax
            If (Value < Mymin) Then Value = Mymin

            myAlarmLow = Value

        End Set
    End Property

    Public Property AlarmHigh() As Single
        Get
            AlarmHigh = MyAlarmHigh
        End Get
        Set(ByVal Value As Single)
            If (Value > MyMax) Then Value = MyMax
            If (Value < Mymin) Then Value = Mymin
            MyAlarmHigh = Value

        End Set
    End Property


    Public Property LevelColor() As Color
        Get
            LevelColor = myColor
        End Get
        Set(ByVal value As Color)
            myColor = value
            GlevelColor.Color = value

        End Set
    End Property


    Public Property MaxLevel() As Single
        Get
            MaxLevel = MyMax
        End Get
        Set(ByVal Value As Single)
            ' Changing the range redraws the scale but leaves the bar at its old height until
            ' Level is set again.
            MyMax = Value
            UpdateFirst = True
            MakeDial()
        End Set
    End Property

    Public Property MinLevel() As Single
        Get
            MinLevel = Mymin
        End Get
        Set(ByVal Value As Single)
            Mymin = Value
            UpdateFirst = True
            MakeDial()
        End Set
    End Property

    Public Property NightMode() As Boolean
        Get
            NightMode = isNight
        End Get
        Set(ByVal Value As Boolean)
            isNight = Value
            MyLabel.NightMode = Value
            Scale.NightMode = Value
            UpdateFirst = True
            MakeDial()
        End Set

    End Property

    Public Property MajorDivs() As Integer
        Get

            MajorDivs = Major
        End Get
        Set(ByVal Value As Integer)
            Major = Value
            UpdateFirst = True
            MakeDial()
        End Set
    End Property
    Public Property MinorDivs() As Integer
        Get

            MinorDivs = Minor
        End Get
        Set(ByVal Value As Integer)
            Minor = Value
            UpdateFirst = True
            MakeDial()

        End Set

    End Property
    Public Sub MakeDial()
        Dim place As System.Drawing.Point

        Dim TextColor As SolidColorBrush


        ' Returns early when nothing changed or before layout has given Tics a usable height; the
        ' LayoutUpdated handler calls again, so the draw happens once it has.
        If Not UpdateFirst Then Exit Sub
        If Tics.ActualHeight < 10 Then Exit Sub


        Dim MajorStep As Double = (MyMax - Mymin) / Major
        Dim MajorHeight As Single = Tics.ActualHeight
        Dim MajorDivision As Single = MajorHeight / Major
        Dim MinorDivision As Single = MajorDivision / Minor
        Tics.Children.Clear()

        ' Major+1 major ticks run from the bottom (Y equal to the height) to the top (Y 0), with
        ' Minor-1 minor ticks between each pair; with height 500, Major 10 and Minor 2, major tick
        ' 3 sits at Y 350 and its minor tick at Y 325.
        For I As Integer = 0 To Major
            Dim newLine As New System.Windows.Shapes.Line


            newLine.X1 = 80
            newLine.X2 = 130
            newLine.Y1 = MajorHeight - MajorDivision * I
            newLine.Y2 = newLine.Y1
            If (isNight) Then
                newLine.Stroke = System.Windows.Media.Brushes.DarkOrange
            Else
                newLine.Stroke = System.Windows.Media.Brushes.White
            End If

            newLine.StrokeThickness = 10
            Tics.Children.Add(newLine)

            If (I < Major) Then
                For k As Integer = 1 To Minor - 1
                    newLine = New System.Windows.Shapes.Line

                    newLine.X1 = 100
                    newLine.X2 = 130
                    newLine.Y1 = MajorHeight - MajorDivision * I - MinorDivision * k
                    newLine.Y2 = newLine.Y1
                    If (isNight) Then
                        newLine.Stroke = System.Windows.Media.Brushes.DarkOrange
                    Else
                        newLine.Stroke = System.Windows.Media.Brushes.White
                    End If
                    newLine.StrokeThickness = 5
                    Tics.Children.Add(newLine)
                Next k
            End If
        Next I

        For I As Integer = 0 To Major
            Dim temp As String

            Dim templevel As Double = Mymin + I * (MajorStep)
            temp = Format(templevel, myformat)
            If (isNight) Then
                TextColor = System.Windows.Media.Brushes.DarkOrange
            Else
                TextColor = System.Windows.Media.Brushes.White
            End If
            place.X = 30
            place.Y = MajorHeight - MajorDivision * I - 5
            MakeLabel(temp, 0, place, 40, Tics, TextColor)
        Next I

        UpdateFirst = False
    End Sub

    Public Property FormatString() As String
        Get
            FormatString = myformat
        End Get
        Set(ByVal Value As String)
            ' Only applied at the next scale redraw, which this setter does not request.
            myformat = Value
        End Set
    End Property


    Private Sub BarGraph_LayoutUpdated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.LayoutUpdated
        MakeDial()

    End Sub

    Private Sub BackRect_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles BackRect.MouseMove
        ' LeftButton converts to True only when it is Pressed, so the handle follows the pointer
        ' only while the button is held.
        If e.LeftButton Then
            HandleChange = True
            Dim Hpoint As Point = e.GetPosition(BackRect)
            Dim MHand As New Thickness
            MHand.Top = Hpoint.Y
            MHand.Left = -20
            Handle.Margin = MHand
            ' Maps pointer Y in the 1000-unit BackRect space back to a value: Y 750 with range 0
            ' to 100 gives 25, and the Level setter clamps points outside the bar.
            Level = Mymin + (MyMax - Mymin) * (1000 - Hpoint.Y) / 1000

        End If
    End Sub

    Private Sub BackRect_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles BackRect.MouseLeftButtonUp

        RaiseEvent LevelChanged()
        HandleChange = False

    End Sub

End Class
