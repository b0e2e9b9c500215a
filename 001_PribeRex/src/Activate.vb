' Holds the shared font and brushes that the controls read, plus a gate that swaps in
' caller-supplied font, accent and border brushes only when the passed code equals the stored
' constant. A matching call sets LibActivated; a non-matching call clears it and leaves the
' current font and brushes unchanged.
Imports System.Windows.Markup
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Media

Public Module Activate
    Private Const LicenseCode As Integer = 2101371
    Friend LibActivated As Boolean = False

    Public GlobalFont As New FontFamily("Arial Black")
    Public myBorderBack As SolidColorBrush = Brushes.Black
    Public MyAccent As SolidColorBrush = Brushes.Aqua
    ' Value text, caption text and target marker of the WindGauge (read through x:Static).
    Public MyValue As SolidColorBrush = Brushes.White
    Public MyLabel As SolidColorBrush = Brushes.LightGray
    Public MyTarget As SolidColorBrush = Brushes.Orange

    ''' <summary>
    ''' The language override is tried only when an earlier matching call already set LibActivated,
    ''' and any exception it throws is swallowed, so activation still completes.
    ''' </summary>
    Public Sub ActivateCYVINIX4(ByVal License As Integer, ByVal ApFont As FontFamily, ByVal Accent As SolidColorBrush, BorderBack As SolidColorBrush)

        If (License = LicenseCode) Then

            Try
                If (LibActivated) Then
                    FrameworkElement.LanguageProperty.OverrideMetadata(
                    GetType(FrameworkElement),
                    New FrameworkPropertyMetadata(XmlLanguage.GetLanguage(CultureInfo.CurrentCulture.IetfLanguageTag)))
                End If
            Catch ex As Exception

            End Try

            LibActivated = True

            GlobalFont = ApFont
            MyAccent = Accent
            myBorderBack = BorderBack
        Else
            LibActivated = False
        End If
    End Sub
End Module
