''' <summary>
''' Shows navigation readouts (speed, course, course to steer, cross-track error) as formatted text
''' next to a Compass child, or switches to heading and water-speed labels when ShowMAG is set.
''' Values arrive one property at a time or all together through Data, which routes them to the
''' individual setters. A value of -1 is a sentinel: setters render it as "--", and a SOG of -1 or
''' above 200 voids the other readings. XTE and XTEdir share one rendering rule, so setting either
''' refreshes the XTE text. NightMode fans the flag out to every child label and the compass.
''' </summary>
Public Class SquareCompass
#Region "Private Fields"
    Private isNight As Boolean = False
    Private SOGL As Single = 0.0
    Private COGL As Single = 0.0
    ''' <summary>
    ''' -1 is the "no value" marker, so CTS starts out displayed as "--".
    ''' </summary>
    Private CTSL As Single = -1.0
    Private XTEL As Single = 0.0
    Private XTEDirL As String = ""
    Private TrueHeadingL As Boolean = False
    Private MagCompass As Boolean = False
    Private myDataType As Integer = IS_Compass
#End Region ' Fields

#Region "public Property"
    Property DataType() As Integer
        Get
            Return myDataType
        End Get
        Set(ByVal value As Integer)
            myDataType = value
        End Set
    End Property
    Property TrueHeading() As Boolean
        Set(ByVal value As Boolean)
            TrueHeadingL = value
            ' The bottom label text doubles as the compass tooltip.
            If TrueHeadingL Then
                BotLabel.ShowText = "Heading (True)"
            Else
                BotLabel.ShowText = "Heading (Mag)"
            End If
            Compass.ToolTip = BotLabel.ShowText
        End Set
        Get
            Return TrueHeadingL
        End Get
    End Property

    Property NightMode() As Boolean
        Set(ByVal value As Boolean)
            ' No change check: every set pushes the flag to all ten children.
            isNight = value
            SOGlabel.NightMode = isNight
            SOGnum.NightMode = isNight
            COGlabel.NightMode = isNight
            COGnum.NightMode = isNight
            CTSlabel.NightMode = isNight
            CTSnum.NightMode = isNight
            XTElabel.NightMode = isNight
            XTEnum.NightMode = isNight
            Compass.nightmode = isNight
            BotLabel.NightMode = isNight
        End Set
        Get
            Return isNight
        End Get
    End Property

    Property XTEdir() As String
        Set(ByVal value As String)
            XTEDirL = value
            ' Same rendering as the XTE setter. Example: XTEL 0.25 with suffix "R" gives "0.250R",
            ' and 1.46 gives "1.5R". With an empty suffix, "0" is shown whatever the value.
            If XTEL = -1.0 Then
                XTEnum.ShowText = "--"
            Else
                If XTEDirL <> "" Then
                    If XTEL < 1 Then
                        XTEnum.ShowText = Format(XTEL, "0.000") & XTEDirL
                    Else
                        XTEnum.ShowText = Format(XTEL, "0.0") & XTEDirL
                    End If
                Else
                    XTEnum.ShowText = "0"
                End If
            End If
        End Set
        Get
            Return XTEDirL
        End Get
    End Property

    Property COG() As Single
        Set(ByVal value As Single)
            COGL = value
            ' Compass receives the raw value, including -1; only the text is guarded. Format "000"
            ' pads, so 5.4 shows "005".
            Compass.Heading = COGL
            If COGL >= 0 Then
                COGnum.ShowText = Format(COGL, "000")
            Else
                COGnum.ShowText = "--"
            End If
        End Set

        Get
            Return COGL
        End Get
    End Property

    Property CTS() As Single
        Get
            Return CTSL
        End Get
        Set(ByVal value As Single)
            CTSL = value
            Compass.CTS = CTSL
            ' Anything outside 0..360, including the -1 marker, shows "--".
            If CTSL < 0 Or CTSL > 360 Then
                CTSnum.ShowText = "--"
            Else
                CTSnum.ShowText = Format(CTSL, "000")
            End If
        End Set
    End Property

    Property SOG() As Single
        Get
            Return SOGL
        End Get
        Set(ByVal value As Single)
            'took out gliding on purpose, otherwise, it won't register at all
            SOGL = value
            ' An invalid speed resets XTEL, CTSL and COGL directly, bypassing their setters, so
            ' their displayed text and the Compass keep old values until those properties are set
            ' again.
            If SOGL = -1 Or SOGL > 200 Then
                SOGnum.ShowText = "--"
                XTEL = -1
                CTSL = -1
                COGL = -1
            ElseIf SOGL < 10 Then
                ' Below 10, two decimals: 7.456 shows "7.46", while 12.34 shows "12.3".
                SOGnum.ShowText = Format(SOGL, "0.00")
            Else
                SOGnum.ShowText = Format(SOGL, "0.0")
            End If
        End Set
    End Property
    Property XTE() As Single 'no time for gliding, assume only numbers
        Get
            Return XTEL
        End Get
        Set(ByVal value As Single)
            XTEL = value
            If XTEL = -1.0 Then
                XTEnum.ShowText = "--"
            Else
                If XTEDirL <> "" Then
                    If XTEL < 1 Then
                        XTEnum.ShowText = Format(XTEL, "0.000") & XTEDirL
                    Else
                        XTEnum.ShowText = Format(XTEL, "0.0") & XTEDirL
                    End If
                Else
                    XTEnum.ShowText = "0"
                End If
            End If
        End Set
    End Property

    Property ShowMAG() As Boolean
        Get
            Return MagCompass
        End Get
        Set(ByVal value As Boolean)
            MagCompass = value
            If value Then
                COGlabel.ShowText = "HDG"
                SOGlabel.ShowText = "STW"
                CTSlabel.Visibility = Windows.Visibility.Hidden
                XTElabel.Visibility = Windows.Visibility.Hidden
                CTSnum.Visibility = Windows.Visibility.Hidden
                XTEnum.Visibility = Windows.Visibility.Hidden
                BotLabel.Visibility = Windows.Visibility.Visible
            Else
                COGlabel.ShowText = "COG"
                SOGlabel.ShowText = "SOG"
                CTSlabel.Visibility = Windows.Visibility.Visible
                XTElabel.Visibility = Windows.Visibility.Visible
                CTSnum.Visibility = Windows.Visibility.Visible
                XTEnum.Visibility = Windows.Visibility.Visible
                BotLabel.Visibility = Windows.Visibility.Hidden
            End If
        End Set
    End Property
#End Region ' Properties
    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Me.FontFamily = Activate.GlobalFont
        'global night mode
        Dim savedNight As Boolean = isNight
        ' Both sets push to the children, and the second leaves them matching the flag saved
        ' before the toggle.
        NightMode = True
        NightMode = savedNight
        ' Written to the field directly, so neither Compass.CTS nor CTSnum is updated here.
        CTSL = -1.0
    End Sub


    Dim MyDataSource As Integer
    Dim mydata As common.Idata = New common.Idata

    Public Property Data() As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal value As common.Idata)
            mydata = value
            ' In magnetic mode the compass shows heading and the speed line shows water speed.
            ' CTSL is cleared only in the field, without refreshing the CTS display.
            If MagCompass Then
                CTSL = -1
                COG = mydata.HDG
                SOG = mydata.STW
            Else
                SOG = mydata.SOG
                ' SOG is set first and then read back, so the sentinel check uses the stored
                ' value. XTE is set before XTEdir so the XTEdir setter renders with the new XTEL;
                ' on the invalid path XTEL is -1, so "--" wins over the empty suffix.
                If SOG = -1 Or SOG > 200 Then
                    COG = -1
                    CTS = -1
                    XTE = -1
                    XTEdir = ""
                Else
                    COG = mydata.COG
                    XTE = mydata.XTE
                    XTEdir = mydata.XTEdir
                    CTS = mydata.CTS
                End If
            End If
        End Set
    End Property

    Public Property DataSource() As Integer
        Get
            Return MyDataSource
        End Get
        Set(ByVal value As Integer)
            ' Only stored; nothing in this class reads it.
            MyDataSource = value
        End Set
    End Property

End Class
