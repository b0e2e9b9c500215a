' Shared helpers for the instrument controls: PolarToRect and PolarAngfromRect convert between x/y
' offsets and bearings measured clockwise from the positive y axis, MakeLabel and MeasureText lay
' out text in GlobalFont at a given size, and CalcTrueWind turns apparent wind and boat speed into
' true wind and VMG. Idata is one record of boat readings handed to controls such as the compass
' panel.
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public Module common
    ''' <summary>
    ''' As a Structure each copy carries its own scalar fields, while the four array fields start as
    ''' Nothing until assigned and are then shared between copies.
    ''' </summary>
    Public Structure Idata
        Dim Latitude As Double
        Dim Longitude As Double
        Dim SOG As Double
        Dim AVGspeed As Double
        Dim TripDist As Double
        Dim OdoDist As Double
        Dim COG As Double
        Dim CTS As Double
        Dim XTE As Double
        Dim XTEdir As String
        Dim DTW As Double
        Dim STW As Double
        Dim Depth As Double
        Dim AWS As Double
        Dim AWA As Double
        Dim TWS As Double
        Dim TWA As Double
        Dim VMG As Double
        Dim VMGWP As Double
        Dim HDG As Double
        Dim PolarTarget As Double
        Dim Eff As Double
        Dim AirTemp As Double
        Dim WaterTemp As Double
        Dim Bar As Double
        Dim Heel As Double
        Dim RPMPort As Double
        Dim RPMStbd As Double
        Dim BoostPort As Double
        Dim BoostStbd As Double
        Dim TiltPort As Integer
        Dim TiltStbd As Integer
        Dim OilPressPort As Double
        Dim OilPressStbd As Double
        Dim OilTempPort As Double
        Dim OilTempStbd As Double
        Dim EngineTempPort As Double
        Dim EngineTempStbd As Double
        Dim VoltagePort As Double
        Dim VoltageStbd As Double
        Dim FuelRatePort As Double
        Dim FuelRateStbd As Double
        Dim HoursPort As Double
        Dim HoursStbd As Double
        Dim CoolPressPort As Double
        Dim CoolpressStbd As Double
        Dim FuelPressPort As Double
        Dim FuelpressStbd As Double

        Dim Status1Port As UShort
        Dim Status1Stbd As UShort
        Dim Status2Port As UShort
        Dim Status2Stbd As UShort
        Dim PctLoadPort As Integer
        Dim PctLoadStbd As Integer
        Dim PctTorquePort As Integer
        Dim PctTorqueStbd As Integer

        Dim BatVoltage() As Double
        Dim BatCurrent() As Double
        Dim BatTemp() As Double
        Dim TankPercent() As Integer

        Dim DepthAlarm As Boolean
        Dim AlarmDepth As Double
        Dim DepthUnits As String
        Dim Speedunits As String
        Dim TempUnits As String
        Dim VolUnits As String
        Dim CourseMag As Boolean
        Dim Variation As Double
    End Structure
    Public Enum Tanktype
        FlFuel
        FlWater
        FlGrayWater
        FlFishWell
        FlOil
        FlSewage
    End Enum


    Public Sub PolarToRect(ByVal r As Double, ByVal theta As Double,
                          ByRef x As Double, ByRef y As Double)
        'convert the polar coordinates (r,theta) to
        'rectangular coordinates (x,y)
        theta = -theta + 90.0
        Dim t = Math.PI * theta / 180.0
        x = r * Math.Cos(t)
        y = r * Math.Sin(t)
    End Sub
    Public Function SmallerOf(ByVal a As Double, ByVal b As Double) As Double
        'return the smaller of two Doubles
        If a < b Then
            Return a
        Else
            Return b
        End If
    End Function
    Public Function LargerOf(ByVal a As Double, ByVal b As Double) As Double
        'return the larger of two Doubles

        If a > b Then
            Return a
        Else
            Return b
        End If
    End Function
    ''' <summary>
    ''' Splits apparent wind into a part along the bow and a part across it, subtracts boat speed
    ''' from the along-bow part and takes the resulting vector as true wind. Example: AWS 10 at AWA
    ''' 90 with boat speed 5 gives Height 10 and Baseline -5, so TWS is about 11.18, TWangle is 90 +
    ''' 26.57 = 116.57 and VMG is about -2.24.
    ''' </summary>
    Public Sub CalcTrueWind(ByVal AWSpeed As Double, ByVal AWangle As Double, ByVal BoatSpeed As Double, ByRef TWSpeed As Double, ByRef TWangle As Double, ByRef VMG As Double)
        Dim Boat, Height, Baseline, thetaR As Double
        Dim foldAngle As Double

        foldAngle = AWangle
        ' Angles above 180 are folded onto 0 to 180, e.g. 300 becomes 60; the side is restored at
        ' the end.
        If foldAngle > 180 _
            And foldAngle < 360 Then
            foldAngle = Math.Abs(-(360 - foldAngle))
        End If

        ' cos(90 - foldAngle) equals sin(foldAngle), so Height is the cross-boat part of the apparent wind
        ' and Boat is the part along the bow.
        thetaR = Radians(90 - foldAngle)
        Height = AWSpeed * Math.Cos(thetaR)
        Boat = AWSpeed * Math.Sin(thetaR)
        Baseline = Boat - BoatSpeed
        TWSpeed = Math.Sqrt((Height * Height) + (Baseline * Baseline))
        ' Guards the division when Height is exactly zero, for instance when AWS is 0.
        If Height <> 0 Then
            TWangle = 90 - Degrees(Math.Atan(Baseline / Height))
        Else
            TWangle = foldAngle
        End If
        ' Within 1 degree of dead astern the apparent angle is used directly.
        If Math.Abs(AWangle - 180) < 1 Then TWangle = AWangle
        If AWangle > 180 Then TWangle = 360 - TWangle
        VMG = BoatSpeed * Math.Cos(Radians(TWangle))
    End Sub
    ''' <summary>
    ''' The text is measured with FormattedText in the same font so the TextBlock's margin puts the
    ''' text centre on center, and the rotation turns it about that same centre. parent is
    ''' late-bound, so it must be an object with a Children collection, such as a Canvas.
    ''' </summary>
    Public Sub MakeLabel(ByVal text As String, ByVal rotate As Double, ByVal center As Global.System.Drawing.Point, ByVal size As Double, ByVal parent As Object, ByVal col As Brush)
        ' makes a text label for compass with rotation, location and size
        ' used by other controls
        Dim t As New TextBlock
        Dim F1 As New Typeface(GlobalFont.ToString)
        Dim myculture As New CultureInfo(&H409, False)
        Dim FormattedText As New System.Windows.Media.FormattedText(text, myculture, System.Windows.FlowDirection.LeftToRight, F1, size, col)
        Dim offset As New Thickness
        Dim myRotate As New RotateTransform
        offset.Top = center.Y - (FormattedText.Height * 0.5)
        offset.Left = center.X - (FormattedText.Width * 0.5)
        offset.Bottom = 0
        offset.Right = 0
        t.FontFamily = GlobalFont
        t.Foreground = col
        t.FontSize = size
        t.Text = FormattedText.Text
        t.Margin = offset
        myRotate.CenterX = FormattedText.Width * 0.5
        myRotate.CenterY = FormattedText.Height * 0.5
        myRotate.Angle = rotate
        t.RenderTransform = myRotate
        parent.Children.Add(t)
    End Sub

    ''' <summary>
    ''' Returns a bearing clockwise from the positive y axis, the inverse of PolarToRect's angle.
    ''' Example: x 1, y -1 gives 180 - 45 = 135, and x -1, y 1 gives 360 - 45 = 315; the origin
    ''' returns 0.
    ''' </summary>
    Public Function PolarAngfromRect(ByVal x As Double, ByVal y As Double) As Double
        '  convert x, y to polar angle
        Dim temp As Double

        If y = 0 Then
            If x > 0 Then  ' 90 deg
                temp = 90
            ElseIf x < 0 Then   ' 270 deg
                temp = 270
            Else : temp = 0 ' x = 0   not defined
            End If
        Else
            Dim ratio As Double = x / y
            If x >= 0 And y > 0 Then
                temp = Degrees(Math.Atan(ratio))  ' 0 - 90
            ElseIf x >= 0 And y < 0 Then
                temp = 180 + Degrees(Math.Atan(ratio))  ' 90 - 180
            ElseIf x < 0 And y < 0 Then
                temp = 180 + Degrees(Math.Atan(ratio))  ' 180 - 270
            Else  ' x<0 and y>0
                temp = 360 + (Degrees(Math.Atan(ratio)))   ' 270 - 360
            End If
        End If
        Return temp
    End Function
    ''' <summary>
    ''' Uses the same typeface, culture and size as MakeLabel, so the size matches a label made from
    ''' the same text; the empty brush only fills the constructor's brush argument.
    ''' </summary>
    Public Function MeasureText(ByVal text As String, ByVal size As Double) As Size
        ' return the height and width needed for string of size
        Dim Col As Brush = New Windows.Media.SolidColorBrush
        Dim F1 As New Typeface(GlobalFont.ToString)
        Dim myculture As New CultureInfo(&H409, False)
        Dim FormattedText As New System.Windows.Media.FormattedText(text, myculture, System.Windows.FlowDirection.LeftToRight, F1, size, Col)
        Dim length As Size
        length.Width = FormattedText.Width
        length.Height = FormattedText.Height
        Return length
    End Function

    ''' <summary>
    ''' type is a plain Integer, so any value outside the six Tanktype members, such as -1 or 6,
    ''' returns NA.
    ''' </summary>
    Public Function FluidName(ByVal type As Integer) As String
        Select Case type
            Case Tanktype.FlFuel
                Return "Fuel"
            Case Tanktype.FlWater
                Return "Fresh Water"
            Case Tanktype.FlGrayWater
                Return "Waste Water"
            Case Tanktype.FlFishWell
                Return "Live Well"
            Case Tanktype.FlOil
                Return "Oil"
            Case Tanktype.FlSewage
                Return "Holding"
            Case Else
                Return "NA"
        End Select
    End Function
End Module
