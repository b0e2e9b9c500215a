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


End Class
