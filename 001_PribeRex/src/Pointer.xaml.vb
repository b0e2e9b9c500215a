''' <summary>
''' The needle of the dial gauges, turned by PointAngle about its centre. PointLen, tailLen,
''' PointThickness, CentreX and CentreY are in the control's own units; any of them left at 0 is
''' taken from the control's size, so with only PointAngle set the needle fits the control.
''' </summary>
Public Class Pointer

    Dim PointLenL As Single = 0
    Dim TailLenL As Single = 0
    Dim PointThicknessL As Single = 0
    Dim CentreXL As Single = 0
    Dim CentreYL As Single = 0

    ''' <summary>
    ''' Degrees clockwise from 12 o'clock.
    ''' </summary>
    Public Property PointAngle() As Single
        Get
            Return CSng(NeedleAngle.Angle)
        End Get
        Set(ByVal value As Single)
            NeedleAngle.Angle = value
        End Set
    End Property

    Public Property PointLen() As Single
        Get
            Return PointLenL
        End Get
        Set(ByVal value As Single)
            PointLenL = value
            PlaceNeedle()
        End Set
    End Property

    Public Property tailLen() As Single
        Get
            Return TailLenL
        End Get
        Set(ByVal value As Single)
            TailLenL = value
            PlaceNeedle()
        End Set
    End Property

    Public Property PointThickness() As Single
        Get
            Return PointThicknessL
        End Get
        Set(ByVal value As Single)
            PointThicknessL = value
            PlaceNeedle()
        End Set
    End Property

    Public Property CentreX() As Single
        Get
            Return CentreXL
        End Get
        Set(ByVal value As Single)
            CentreXL = value
            PlaceNeedle()
        End Set
    End Property

    Public Property CentreY() As Single
        Get
            Return CentreYL
        End Get
        Set(ByVal value As Single)
            CentreYL = value
            PlaceNeedle()
        End Set
    End Property

    Public Property PointBrush() As Brush
        Get
            Return Needle.Stroke
        End Get
        Set(ByVal value As Brush)
            Needle.Stroke = value
        End Set
    End Property

    ''' <summary>
    ''' Draws the needle pointing up from the centre, with its tail below it; the rotation turns
    ''' it about the same centre.
    ''' </summary>
    Private Sub PlaceNeedle()
        Dim cx As Double = CentreXL
        Dim cy As Double = CentreYL
        Dim plen As Double = PointLenL
        Dim tlen As Double = TailLenL
        Dim thick As Double = PointThicknessL
        If cx <= 0 Then cx = ActualWidth * 0.5
        If cy <= 0 Then cy = ActualHeight * 0.5
        If plen <= 0 Then plen = Math.Min(ActualWidth, ActualHeight) * 0.45
        If tlen <= 0 Then tlen = plen * 0.2
        If thick <= 0 Then thick = plen * 0.04 + 1
        Needle.X1 = cx
        Needle.X2 = cx
        Needle.Y1 = cy + tlen
        Needle.Y2 = cy - plen
        Needle.StrokeThickness = thick
        NeedleAngle.CenterX = cx
        NeedleAngle.CenterY = cy
    End Sub

    Private Sub Pointer_SizeChanged(sender As Object, e As SizeChangedEventArgs) Handles Me.SizeChanged
        PlaceNeedle()
    End Sub
End Class
