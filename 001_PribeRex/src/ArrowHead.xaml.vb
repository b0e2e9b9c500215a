' Rotates and colours an arrow-head shape: the angle and fill properties cache their values and
' push them straight to the rotate transform and the head shape declared in markup.
Imports System.Windows.Media

Public Class ArrowHead
    Dim myAngle As Single
    Dim MyBrush As Brush

    Public Sub New()
        myAngle = 0.0

        ' This call is required by the designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Property angle() As Single

        Get
            Angle = myAngle
        End Get
        Set(ByVal Value As Single)
            myAngle = Value
            ArrowAngle.Angle = myAngle


        End Set

    End Property

    Public Property Fill() As Brush
        Get
            Fill = MyBrush
        End Get
        Set(ByVal Value As Brush)
            MyBrush = Value
            Head.Fill = MyBrush
        End Set
    End Property

End Class
