Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' Interaction logic for CompassDial.xaml
''' </summary>
Partial Public Class CompassDial
    Dim isnight As Boolean = False
    Dim HDGtopL As Single = 0    'heading turned to the top of the card
    Dim Mylinebrush As Brushes
    Dim MyTextbrush As SolidColorBrush
    Dim UpdateFirst As Boolean = True ' Need to draw once if canvas size is known say 100 x 100

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Draws in the 100 x 100 canvas around (50,50) and adds to Compdial without clearing, so
    ''' callers must clear it first or lines double up. Major ticks every 30 degrees run from radius
    ''' 40 to 46. Minor ticks at +10 and +20 degrees run from 43.2 to 46.
    ''' </summary>
    Sub CreateDialMarks()
        ' create tick marks can be called as needed for instance night mode toggle
        Dim ix As Double
        Dim ix2 As Double
        Dim iy As Integer
        Dim iz As Integer
        ' These are Single but are passed ByRef to Double parameters. VB copies the value back
        ' with narrowing.
        Dim x2 As Single
        Dim y2 As Single
        Dim y3 As Single
        Dim x3 As Single
        Dim length As Double
        length = 40

        For iy = 0 To 36 Step 3
            Dim lOuter As New System.Windows.Shapes.Line
            ix = iy * 10
            PolarToRect(length, ix, x2, y2)    ' inner ends of tick marks two setsY
            x2 = x2 + 50
            y2 = y2 + 50
            PolarToRect(length * 1.15, ix, x3, y3)  'outer ends
            x3 = x3 + 50
            y3 = y3 + 50
            lOuter.X1 = x2
            lOuter.X2 = x3
            lOuter.Y1 = y2
            lOuter.Y2 = y3
            If isnight Then
                lOuter.Stroke = Brushes.DarkOrange
            Else
                lOuter.Stroke = Brushes.White
            End If
            lOuter.StrokeThickness = 1
            Compdial.Children.Add(lOuter)
            ' draw short lines .... intervals plus minutes
            For iz = 1 To 2
                Dim l As New System.Windows.Shapes.Line
                ix2 = ix + (iz * 10)
                PolarToRect(length * 1.08, ix2, x2, y2)    ' inner ends of tick marks two setsY
                x2 = x2 + 50
                y2 = y2 + 50
                PolarToRect(length * 1.15, ix2, x3, y3)  'outer ends
                x3 = x3 + 50
                y3 = y3 + 50
                l.X1 = x2
                l.X2 = x3
                l.Y1 = y2
                l.Y2 = y3
                If isnight = True Then
                    l.Stroke = Brushes.DarkOrange
                Else
                    l.Stroke = Brushes.White
                End If
                l.StrokeThickness = 0.8
                Compdial.Children.Add(l)
            Next
        Next
    End Sub
    ''' <summary>
    ''' LayoutUpdated fires often, so UpdateFirst limits drawing to once after each clear.
    ''' </summary>
    Private Sub Compdial_LayoutUpdated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Compdial.LayoutUpdated
        '  draw the circle, marks, and labels
        Dim iy As Integer
        Dim labeltext As String = ""
        Dim xnum As Single
        Dim ynum As Single
        Dim labelpt As System.Drawing.Point
        Dim length As Double

        ' Before the first layout the canvas measures 0, and drawing then would be wasted.
        If Compdial.ActualHeight < 10.0 Then Exit Sub

        If UpdateFirst = True Then   ' no need to do it when only size change occurs
            Dim back As New System.Windows.Shapes.Ellipse
            back.Height = 100
            back.Width = 100
            Dim bback As New SolidColorBrush
            bback = Brushes.Black
            back.Fill = bback
            ' Added first so the black face sits behind the ticks and labels.
            Compdial.Children.Add(back)
            CreateDialMarks()
            ' bback is reused from here on as the label colour, not the face colour.
            If isnight = True Then
                bback = Brushes.DarkOrange
            Else
                bback = Brushes.White
            End If
            UpdateFirst = False
            'draw main marker lables
            length = 38
            For iy = 0 To 270 Step 90
                Select Case iy
                    Case 0 : labeltext = "N"
                    Case 90 : labeltext = "E"
                    Case 180 : labeltext = " S"
                    Case 270 : labeltext = "W"
                End Select
                ' Subtracting 180 together with 50 - x and 50 + y puts bearing iy on the screen
                ' with y downward. For example, N lands at (50,12) and E at (88,50).
                PolarToRect(length, iy - 180, xnum, ynum)
                labelpt.X = 50 - xnum
                labelpt.Y = 50 + ynum
                MakeLabel(labeltext, iy, labelpt, 4, Compdial, bback)
            Next
            'draw the other labels
            For iy = 30 To 330 Step 30
                ' Changing the loop variable skips 90, 180 and 270, which already carry letters.
                ' The next Step then gives 120, 210 and 300.
                If iy = 90 Or iy = 180 Or iy = 270 Then iy = iy + 30
                PolarToRect(length, iy - 180, xnum, ynum)
                labelpt.X = 50 - xnum
                labelpt.Y = 50 + ynum
                MakeLabel(" " & Format(iy, "000"), iy, labelpt, 4, Compdial, bback)
            Next
        End If
    End Sub
    ''' <summary>
    ''' The card is rotated by minus the value about its centre, which brings that bearing to the
    ''' top. For example, 90 puts E at the top.
    ''' </summary>
    Property HDGtop() As Single
        Get
            Return HDGtopL
        End Get
        Set(ByVal value As Single)
            HDGtopL = value
            CardAngle.Angle = -HDGtopL ' the mark on the compass to show compass heading
        End Set
    End Property

    ''' <summary>
    ''' Clearing the children and setting UpdateFirst makes the next LayoutUpdated redraw everything
    ''' in the new colours.
    ''' </summary>
    Property nightmode() As Boolean
        Get
            Return isnight
        End Get
        Set(ByVal value As Boolean)
            isnight = value
            Compdial.Children.Clear()
            UpdateFirst = True
            Compdial.InvalidateVisual()
        End Set
    End Property
    Private Sub CompassDial_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        Me.FontFamily = GlobalFont
    End Sub
End Class
