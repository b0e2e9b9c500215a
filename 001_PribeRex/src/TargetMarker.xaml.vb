Public Class TargetMarker

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub

    ''' <summary>
    ''' Rotates the whole marker about its centre, in degrees clockwise.
    ''' </summary>
    Public Property TargetAngle() As Single
        Get
            Return MarkerAngle.Angle
        End Get
        Set(ByVal value As Single)
            MarkerAngle.Angle = value
        End Set
    End Property

    ''' <summary>
    ''' The colour of both halves of the marker.
    ''' </summary>
    Public Property TargetBrush() As Brush
        Get
            Return PRight.Fill
        End Get
        Set(ByVal value As Brush)
            PRight.Fill = value
            PRight.Stroke = value
            PLeft.Fill = value
            PLeft.Stroke = value
        End Set
    End Property

    ''' <summary>
    ''' True scales the 100-unit marker to the control's actual width, at the top of the control;
    ''' False draws it at its design size.
    ''' </summary>
    Public Property ActualSize() As Boolean
        Get
            Return Marker.Stretch = Stretch.Uniform
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Marker.Stretch = Stretch.Uniform
            Else
                Marker.Stretch = Stretch.None
            End If
        End Set
    End Property

End Class
