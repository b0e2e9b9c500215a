''' <summary>
''' Displays current information by forwarding values to the CurrentH1 child. The Data setter copies
''' course, course to steer, ground speed, heading, water speed and speed units from the record into
''' CurrentH1 in one pass. NightMode acts only when the flag changes: it passes the flag to
''' CurrentH1 and sets the opacity of three border brushes to 0.5 for night and 1 for day. DataType
''' and DataSource are only stored and returned.
''' </summary>
Public Class SquareCurrent
    Dim mydata As common.Idata = New common.Idata
    Dim isnight As Boolean = False
    Dim myDataType As Integer = IS_Current
    Private MyDataSource As Integer

    Property Data() As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal value As common.Idata)
            mydata = value
            CurrentH1.COG = mydata.COG
            CurrentH1.CTS = mydata.CTS
            CurrentH1.SOG = mydata.SOG
            CurrentH1.BoatHeading = mydata.HDG
            CurrentH1.SpeedWater = mydata.STW
            CurrentH1.SpeedUnits = mydata.Speedunits
        End Set
    End Property

    Property NightMode() As Boolean
        Get
            Return isnight
        End Get
        Set(ByVal value As Boolean)
            If isnight <> value Then
                isnight = value
                CurrentH1.nightmode = isnight
                If isnight Then
                    Border1.BorderBrush.Opacity = 0.5
                    Border2.BorderBrush.Opacity = 0.5
                    Border3.BorderBrush.Opacity = 0.5
                Else
                    Border1.BorderBrush.Opacity = 1
                    Border2.BorderBrush.Opacity = 1
                    Border3.BorderBrush.Opacity = 1
                End If
            End If
        End Set
    End Property
    Property DataType() As Integer
        Get
            Return myDataType
        End Get
        Set(ByVal value As Integer)
            myDataType = value
        End Set
    End Property

    Property DataSource() As Integer
        Get
            Return MyDataSource
        End Get
        Set(ByVal value As Integer)
            MyDataSource = value
        End Set
    End Property
End Class
