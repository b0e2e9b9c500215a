' Shared helpers for the display: role-mode and unit constants, module-level flags read elsewhere,
' culture-independent number formatting, centred text drawing and measuring, and the geometry that
' turns bearings into screen offsets and x,y wind components back into compass angles. polartorect
' and PolarAngfromRect use the same convention, with 0 along positive Y and angles growing
' clockwise toward positive X. PrintLabel and TextSize each create and dispose their own GDI+
' fonts, brushes or bitmaps on every call.
Imports System.Drawing
Imports System.Math
Imports System.Runtime.InteropServices
Imports priberex

Public Module CommonStuff

    Public Const IsSingle As Integer = 0
    Public Const IsMaster As Integer = 1
    Public Const IsSlave As Integer = 2
    Public Const IsDemo As Integer = 3

    ''' <summary>
    ''' Metres per second in one statute mile per hour.
    ''' </summary>
    Public Const MSperMH As Double = 0.44704
    Public Const FeetPerMeter As Double = 3.28
    Public Const MetersPerFoot As Double = 0.3048
    Public ShowTools As Boolean = False

    Public found2000 As Boolean = False
    Public found0183 As Boolean = False
    Public MyPath As String = ""
    Public SelectedIscreen As Integer = 0
    Public SetupChanged As Boolean = False

    Public RawWind As Double = 0

    ''' <summary>
    ''' Formats the whole number, keeps its last two characters and parses them back, so 2023 gives
    ''' "23" and then 23, while 7 stays 7.
    ''' </summary>
    Public Function Last_2_digits(ByVal L As Long) As Byte
        Dim s As String = Format$(L, "0")
        s = Right$(s, 2)

        Return Val(s)

    End Function

    ''' <summary>
    ''' Format$ follows the current culture, so a comma-decimal setting turns 3.5 with "0.0" into
    ''' "3,5"; swapping commas for dots gives "3.5" whatever the machine locale.
    ''' </summary>
    Public Function USformat(ByVal n As Single, ByVal f As String) As String

        Dim r As String = Format$(n, f)

        If InStr(r, ",") = 0 Then
            Return r
        Else
            Return r.Replace(",", ".")
        End If

    End Function

    ''' <summary>
    ''' The test compares against UtcNow, so d must be in UTC; the absolute difference makes future
    ''' times count as well, with the limit inclusive, so d 60 s ahead with ExpireSecs 60 is still
    ''' valid.
    ''' </summary>
    Public Function ValidTime(d As Date, ExpireSecs As Long) As Boolean

        Dim dif As Long = DateDiff(DateInterval.Second, d, DateTime.UtcNow)

        If Math.Abs(dif) <= ExpireSecs Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Any value not listed in DorveTix.KeelTypes gives "Unknown".
    ''' </summary>
    Public Function KeelStr(keel As Integer) As String

        Select Case keel
            Case CInt(DorveTix.KeelTypes.FullKeel)
                Return "Full Keel"
            Case CInt(DorveTix.KeelTypes.FinKeel)
                Return "Fin Keel"
            Case CInt(DorveTix.KeelTypes.TrawlerKeel)
                Return "Trawler"
            Case CInt(DorveTix.KeelTypes.PlaningInb)
                Return "Planing Inboard"
            Case CInt(DorveTix.KeelTypes.PlaningOutb)
                Return "Outboard or I/O"
            Case CInt(DorveTix.KeelTypes.BulbKeel)
                Return "Bulb Keel"
            Case CInt(DorveTix.KeelTypes.Zdrive)
                Return "Z-Drive"
            Case Else
                Return "Unknown"
        End Select

    End Function

    ''' <summary>
    ''' Subtracting half the measured size centres the text on (X, Y). The rendering hint and
    ''' contrast are set on the caller's Graphics and stay changed after return.
    ''' </summary>
    Public Sub PrintLabel(ByVal e As System.Drawing.Graphics, ByVal fontname As String, _
            ByVal text As String, _
            ByVal fontsize As Single, _
            ByVal X As Single, _
            ByVal Y As Single, _
            ByVal textColor As System.Drawing.Color)

        Dim tFont As New System.Drawing.Font(fontname, fontsize, System.Drawing.FontStyle.Regular)
        Dim textBrush As New System.Drawing.SolidBrush(textColor)
        Dim tSize As System.Drawing.SizeF

        e.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        e.TextContrast = 12

        tSize = e.MeasureString(text, tFont)

        e.DrawString(text, tFont, textBrush, CSng(X - tSize.Width * 0.5), CSng(Y - tSize.Height * 0.5))

        tFont.Dispose()
        textBrush.Dispose()

    End Sub

    Public Function EorW(ByVal longit As Double) As String

        If longit < 0 Then
            Return "W"
        End If

        Return "E"

    End Function

    Public Function NorS(ByVal lat As Double) As String

        If lat < 0 Then
            Return "S"
        End If

        Return "N"

    End Function

    ''' <summary>
    ''' r = 10, theta = 90 gives an angle of 0 radians, so x = 10 and y = 0, which is to the right
    ''' of the origin.
    ''' </summary>
    Public Sub polartorect(ByVal r As Double, ByVal theta As Double, ByRef x As Double, ByRef y As Double)

        theta = -theta + 90  'invert angle so that true-heading up corresponds to positive Y
        Dim ang As Double = Math.PI * theta / 180  'convert to radians

        x = r * Math.Cos(ang)
        y = r * Math.Sin(ang)

    End Sub

#Region "Size of text"

    ''' <summary>
    ''' A throwaway 100x100 bitmap supplies a Graphics to measure with. The width is scaled by 0.74
    ''' and the height by 0.72, then converted to Integer with rounding, so a 100 x 20 measurement
    ''' returns 74 x 14.
    ''' </summary>
    Public Function TextSize(fontname As String, fontsize As Single, text As String) As Size

        Dim tSize As System.Drawing.SizeF
        Dim bm As New Bitmap(100, 100)
        Dim tFont = New Font(fontname, fontsize, System.Drawing.FontStyle.Regular)
        Dim myg As Graphics = Graphics.FromImage(bm)

        tSize = myg.MeasureString(text, tFont)
        myg.Dispose()
        tFont.Dispose()
        bm.Dispose()

        Dim width As Integer = tSize.Width * 0.74
        Dim height As Integer = tSize.Height * 0.72

        Return New Size(width, height)

    End Function

#End Region

#Region "Compute angle from x,y wind components"

    Public Function PolarAngfromRect(ByVal x As Double, ByVal y As Double) As Double

        ' Zero y is handled first so that x / y below never divides by zero; the origin returns 0.
        If y = 0 Then
            If x > 0 Then
                Return 90

            ElseIf x < 0 Then
                Return 270
            Else
                Return 0
            End If


        ElseIf x >= 0 And y > 0 Then  ' 1st qtr
            Return Degrees(Math.Atan(x / y))

        ElseIf x >= 0 And y < 0 Then  ' 2nd qtr
            ' Here Atan is negative because x >= 0 and y < 0, so adding 180 lands between 90 and
            ' 180.
            Return 180 + Degrees(Math.Atan(x / y))

        ElseIf x < 0 And y < 0 Then  ' 3rd qtr
            ' Both components are negative, so Atan is positive and the result lies between 180
            ' and 270.
            Return 180 + Degrees(Math.Atan(x / y))

        Else   ' 4th quarter
            ' Only x < 0 with y > 0 remains, so Atan is negative. For example, x = -1 and y = 1
            ' gives an Atan of -45 degrees, which becomes 315.
            Return 360 + Degrees(Math.Atan(x / y))
        End If

    End Function


#End Region

End Module
