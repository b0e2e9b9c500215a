' A WPF user control that shows one instrument value in its middle label, picked by DataType from
' the Idata record passed to Data, with free text in the top and bottom labels. Setting Data
' formats the chosen field by its own rules for precision, side suffix and missing-value checks.
' For depth, it also shows or hides a highlight behind the value according to the depth alarm.
' NightMode is forwarded to all three labels both when it is set and when the control loads.
' Changing DataType alone does not redraw; the new type shows on the next Data.
Imports System.Windows.Controls

Public Class SquareDigital
    Private isnight As Boolean = False
    ''' <summary>
    ''' Compared against the IS_ constants in Data's setter. A value matching none of them leaves
    ''' MidLabel unchanged.
    ''' </summary>
    Private myDataType As Integer = 0
    Private mydata As New common.Idata
    Public Property NightMode() As Boolean
        Get
            Return isnight
        End Get
        Set(ByVal value As Boolean)
            isnight = value
            TopLabel.NightMode = value
            MidLabel.NightMode = value
            BotLabel.NightMode = value
        End Set
    End Property
    Public Property TopText() As String
        Get
            Return TopLabel.ShowText
        End Get
        Set(ByVal value As String)
            TopLabel.ShowText = value
        End Set
    End Property
    Public Property MidText() As String
        Get
            Return MidLabel.ShowText
        End Get
        Set(ByVal value As String)
            MidLabel.ShowText = value
        End Set
    End Property
    Public Property BotText() As String
        Get
            Return BotLabel.ShowText
        End Get
        Set(ByVal value As String)
            BotLabel.ShowText = value
        End Set
    End Property
    Public Property DataType() As Integer
        Get
            Return myDataType
        End Get
        Set(ByVal value As Integer)
            myDataType = value
        End Set
    End Property
    Public Property Data() As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal value As common.Idata)
            mydata = value
            Dim ang As Single = 0
            ' An AWS of -1 blanks the value to "--" for every DataType, including depth and
            ' temperatures, before any field is looked at.
            If mydata.AWS = -1 Then
                MidLabel.ShowText = "--"
                Exit Property
            End If
            Select Case myDataType
                Case IS_AWA
                    ang = mydata.AWA
                    ' Angles under 180 get " S", exactly 180 is shown bare, and larger angles are
                    ' shown as 360 minus the angle with " P", so 300 gives "60 P". The rounding
                    ' happens after the test, so 179.6 shows "180 S".
                    If ang < 180.0 Then
                        MidLabel.ShowText = Format(ang, "0") & " S"
                    Else
                        If ang = 180.0 Then
                            MidLabel.ShowText = Format(ang, "0")
                        Else
                            MidLabel.ShowText = Format(Math.Abs(360.0F - ang), "0") & " P"
                        End If
                    End If
                Case IS_AWS
                    MidLabel.ShowText = Format(mydata.AWS, "0.0")
                ' Uses the same starboard and port rule as the apparent angle above.
                Case IS_TWA
                    ang = mydata.TWA
                    If ang < 180.0 Then
                        MidLabel.ShowText = Format(ang, "0") & " S"
                    Else
                        If ang = 180.0 Then
                            MidLabel.ShowText = Format(ang, "0")
                        Else
                            MidLabel.ShowText = Format(Math.Abs(360.0F - ang), "0") & " P"
                        End If
                    End If
                Case IS_TWS
                    MidLabel.ShowText = Format(mydata.TWS, "0.0")
                Case IS_COG
                    ' Zero-padded to three digits, so 7 shows "007".
                    MidLabel.ShowText = Format(mydata.COG, "000")
                Case IS_SOG
                    ' Two decimals under 10 and one from 10 up, so 9.456 shows "9.46" and 12.34
                    ' shows "12.3".
                    If mydata.SOG < 10 Then
                        MidLabel.ShowText = Format(mydata.SOG, "0.00")
                    Else
                        MidLabel.ShowText = Format(mydata.SOG, "0.0")
                    End If
                Case IS_DTW
                    ' A distance of 0 or less is treated as no waypoint and shows "---".
                    If mydata.DTW > 0 Then
                        MidLabel.ShowText = Format(mydata.DTW, "0.00")
                    Else
                        MidLabel.ShowText = "---"
                    End If
                Case IS_DepthDigital
                    ' Exits before the highlight below is updated, so MidBack keeps whatever
                    ' visibility it had before.
                    If mydata.Depth > 1000 Then
                        MidLabel.ShowText = "--"
                        Exit Property
                    End If
                    If mydata.Depth < 20 Then
                        MidLabel.ShowText = Format(mydata.Depth, "0.0")
                    Else
                        MidLabel.ShowText = Format(mydata.Depth, "0")
                    End If
                    ' The highlight shows only when the alarm is enabled and the depth is at or
                    ' below the alarm depth. Hidden still reserves its layout space.
                    If mydata.DepthAlarm Then
                        If mydata.Depth <= mydata.AlarmDepth Then
                            MidBack.Visibility = Windows.Visibility.Visible
                        Else
                            MidBack.Visibility = Windows.Visibility.Hidden
                        End If
                    Else
                        MidBack.Visibility = Windows.Visibility.Hidden
                    End If
                Case IS_STW
                    If mydata.STW < 10 Then
                        MidLabel.ShowText = Format(mydata.STW, "0.00")
                    Else
                        MidLabel.ShowText = Format(mydata.STW, "0.0")
                    End If
                Case IS_VMGtoWP
                    ' The absolute value lets negative values get the same precision as positive
                    ' ones, so -3.456 shows "-3.46".
                    If Math.Abs(mydata.VMGWP) < 10 Then
                        MidLabel.ShowText = Format(mydata.VMGWP, "0.00")
                    Else
                        MidLabel.ShowText = Format(mydata.VMGWP, "0.0")
                    End If
                Case IS_VMGwind
                    If Math.Abs(mydata.VMG) < 10 Then
                        MidLabel.ShowText = Format(mydata.VMG, "0.00")
                    Else
                        MidLabel.ShowText = Format(mydata.VMG, "0.0")
                    End If
                Case IS_Eff
                    ' An efficiency of -1 or below is treated as missing.
                    If mydata.Eff > -1 Then
                        MidLabel.ShowText = Format(mydata.Eff, "##0.0")
                    Else
                        MidLabel.ShowText = "--"
                    End If
                Case IS_WaterTemp
                    ' Temperatures of -100 or below are treated as missing.
                    If mydata.WaterTemp > -100 Then
                        MidLabel.ShowText = Format(mydata.WaterTemp, "##0.0")
                    Else
                        MidLabel.ShowText = "--"
                    End If
                Case IS_AirTemp
                    If mydata.AirTemp > -100 Then
                        MidLabel.ShowText = Format(mydata.AirTemp, "##0.0")
                    Else
                        MidLabel.ShowText = "--"
                    End If
                Case IS_Bar
                    ' Pressure must be positive and is shown as a whole number.
                    If mydata.Bar > 0 Then
                        MidLabel.ShowText = Format(mydata.Bar, "###0")
                    Else
                        MidLabel.ShowText = "--"
                    End If
                Case IS_Heel
                    ' A heel of -100 or below is missing. Positive values show with " S" and
                    ' negative ones as their magnitude with " P", so -4.3 shows "4.3 P", while
                    ' exactly 0 shows "0".
                    If mydata.Heel > -100 Then
                        If mydata.Heel > 0 Then
                            MidLabel.ShowText = Format(Math.Abs(mydata.Heel), "##0.0 S")
                        Else
                            If mydata.Heel < 0 Then
                                MidLabel.ShowText = Format(Math.Abs(mydata.Heel), "##0.0 P")
                            Else
                                MidLabel.ShowText = "0"
                            End If
                        End If
                    Else
                        MidLabel.ShowText = "--"
                    End If
                Case IS_HDG
                    MidLabel.ShowText = Format(mydata.HDG, "0")
            End Select
        End Set
    End Property

    Private Sub SquareDigital_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Re-applies the stored night mode to the labels once the control has loaded.
        TopLabel.NightMode = isnight
        MidLabel.NightMode = isnight
        BotLabel.NightMode = isnight
    End Sub
    ''' <summary>
    ''' Only stored and returned here.
    ''' </summary>
    Private MyDataSource As Integer
    Public Property DataSource() As Integer
        Get
            Return MyDataSource
        End Get
        Set(ByVal value As Integer)
            MyDataSource = value
        End Set
    End Property
End Class
