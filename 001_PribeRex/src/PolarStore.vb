Imports System.Globalization

''' <summary>
''' The target boat speeds of a polar file, for SuperSailW. The table is kept in true wind: the
''' apparent wind and boat speed set here are turned into true wind with CalcTrueWind before the
''' lookup. The file holds speeds in the display units (SpeedMult per unit of BoatSpeed).
''' </summary>
Public Class PolarStore
    Private WindSpeeds() As Double
    Private Angles() As Double
    Private Speeds(,) As Double
    Private AWDirectionL As Single

    Public SpeedMult As Single = 1
    Public APWindSpeed As Single
    Public BoatSpeed As Single

    ''' <summary>
    ''' Degrees from the bow. Port angles over 180 are folded onto the starboard side.
    ''' </summary>
    Public Property AWDirection() As Single
        Get
            Return AWDirectionL
        End Get
        Set(ByVal value As Single)
            If value > 180 Then value = 360 - value
            AWDirectionL = value
        End Set
    End Property

    ''' <summary>
    ''' The target boat speed for the current wind, in the units of BoatSpeed: interpolated
    ''' between the nearest wind speeds and angles of the table. Below the first wind speed it
    ''' scales down to 0 at no wind; above the last it holds the last column. 0 with no polar
    ''' or with a true wind angle outside the table.
    ''' </summary>
    Public ReadOnly Property TargetSpeed() As Single
        Get
            If Angles Is Nothing Or SpeedMult <= 0 Then Return 0
            Dim tws, twa, vmg As Double
            common.CalcTrueWind(APWindSpeed, AWDirectionL, BoatSpeed, tws, twa, vmg)
            tws = tws * SpeedMult
            If twa < Angles(0) Or twa > Angles(Angles.Length - 1) Then Return 0

            ' Row a and a + 1 bracket the angle, column w and w + 1 the wind speed.
            Dim a As Integer = 0
            Do While a < Angles.Length - 2 AndAlso twa > Angles(a + 1)
                a += 1
            Loop
            Dim fa As Double = 0
            If Angles.Length > 1 Then fa = (twa - Angles(a)) / (Angles(a + 1) - Angles(a))
            Dim rowA As Double = AtWind(a, tws)
            Dim rowB As Double = rowA
            If Angles.Length > 1 Then rowB = AtWind(a + 1, tws)
            Return CSng((rowA + (rowB - rowA) * fa) / SpeedMult)
        End Get
    End Property

    Private Function AtWind(ByVal row As Integer, ByVal tws As Double) As Double
        Dim last As Integer = WindSpeeds.Length - 1
        If tws <= WindSpeeds(0) Then Return Speeds(row, 0) * tws / WindSpeeds(0)
        If tws >= WindSpeeds(last) Then Return Speeds(row, last)
        Dim w As Integer = 0
        Do While tws > WindSpeeds(w + 1)
            w += 1
        Loop
        Dim f As Double = (tws - WindSpeeds(w)) / (WindSpeeds(w + 1) - WindSpeeds(w))
        Return Speeds(row, w) + (Speeds(row, w + 1) - Speeds(row, w)) * f
    End Function

    ''' <summary>
    ''' Reads a polar file: a first line of true wind speeds (after an optional label such as
    ''' TWA\TWS), then one line per true wind angle, the angle first and then a target boat speed
    ''' per wind speed. Fields are separated by spaces or tabs, with "." as decimal point; blank
    ''' lines are skipped. Wind speeds are above 0 and rise; angles rise. On success the table is replaced; on any
    ''' fault the old table stays. Returns the status text.
    ''' </summary>
    Public Function getPolar(ByVal filename As String) As String
        Dim name As String = IO.Path.GetFileNameWithoutExtension(filename)
        Try
            Dim rows As New List(Of Double())
            Dim n As Integer = 0
            For Each line As String In IO.File.ReadAllLines(filename)
                Dim fields() As String = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If fields.Length = 0 Then Continue For
                ' The first row may start with a label; later rows must be all numbers.
                Dim first As Integer = 0
                Dim v As Double
                If rows.Count = 0 AndAlso Not Double.TryParse(fields(0), NumberStyles.Float, CultureInfo.InvariantCulture, v) Then first = 1
                Dim nums(fields.Length - first - 1) As Double
                For i As Integer = first To fields.Length - 1
                    If Not Double.TryParse(fields(i), NumberStyles.Float, CultureInfo.InvariantCulture, nums(i - first)) Then
                        Return "Polar " & name & " not loaded: line " & (rows.Count + 1) & " holds '" & fields(i) & "'"
                    End If
                Next
                If rows.Count = 0 Then
                    n = nums.Length
                ElseIf nums.Length <> n + 1 Then
                    Return "Polar " & name & " not loaded: line " & (rows.Count + 1) & " needs an angle and " & n & " speeds"
                End If
                rows.Add(nums)
            Next
            If rows.Count < 2 Or n = 0 Then Return "Polar " & name & " not loaded: no table"

            Dim ws(n - 1), an(rows.Count - 2), sp(rows.Count - 2, n - 1) As Double
            For w As Integer = 0 To n - 1
                ws(w) = rows(0)(w)
                If ws(w) <= 0 OrElse (w > 0 AndAlso ws(w) <= ws(w - 1)) Then Return "Polar " & name & " not loaded: wind speeds must be above 0 and rise"
            Next
            For a As Integer = 0 To rows.Count - 2
                an(a) = rows(a + 1)(0)
                If a > 0 AndAlso an(a) <= an(a - 1) Then Return "Polar " & name & " not loaded: angles must rise"
                For w As Integer = 0 To n - 1
                    sp(a, w) = rows(a + 1)(w + 1)
                Next
            Next
            WindSpeeds = ws
            Angles = an
            Speeds = sp
            Return "Polar " & name & " loaded: " & an.Length & " angles, " & n & " wind speeds"
        Catch ex As Exception
            Return "Polar " & name & " not loaded: " & ex.Message
        End Try
    End Function
End Class
