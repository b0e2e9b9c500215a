' Shows navigation readings as text readouts around a compass control: each numeric setter stores
' its value, formats it into the matching readout and, for COG and CTS, also passes it to the
' compass. A value of -1 marks a reading as missing and shows "--" instead of a number. NightMode
' gives every child the same colour mode, and ShowMAG switches between a course layout (COG, SOG,
' CTS, XTE) and a heading layout (HDG, STW and a bottom heading label).
Imports System.Windows.Controls

''' <summary>
''' Interaction logic for CompassPanel.xaml
''' </summary>
Partial Class CompassPanel
    Dim isNight As Boolean = False, SOGL As Single = 0, COGL As Single = 0, CTSL As Single = -1, XTEL As Single = 0, XTEDirL As String = "", MagCompass As Boolean = False

    Private TrueHeadingL As Object
    Dim mydata As New common.Idata

    Private Sub UserControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        ' force compass to night mode bug in dial
        Dim savedNight As Boolean = isNight
        Me.FontFamily = GlobalFont
        ' Toggling through True and back to the saved value means every child, including the
        ' compass, gets a mode change after load and so rebuilds its drawing, even when the saved
        ' mode is already False.
        NightMode = True
        NightMode = savedNight
        CTSL = -1
    End Sub

    ''' <summary>
    ''' Idata is a Structure, so setting or reading this property copies its fields, although its
    ''' array fields still refer to the same arrays.
    ''' </summary>
    Public Property Data() As common.Idata
        Get
            Return mydata
        End Get
        Set(ByVal value As common.Idata)
            mydata = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' This must come after InitializeComponent because the setter touches named child
        ' controls; the panel starts in the course layout.
        ShowMAG = False
    End Sub

    Dim MyDataSource As Integer
    Public Property DataSource() As Integer
        Get
            Return MyDataSource
        End Get
        Set(ByVal value As Integer)
            MyDataSource = value
        End Set
    End Property

    Public Property NightMode() As Boolean
        ' set all the labels and compass to night colors
        Get
            Return isNight
        End Get
        Set(ByVal value As Boolean)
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
    End Property
    Public Property ShowMAG() As Boolean
        'set the compass to mag version
        Get
            Return MagCompass
        End Get
        Set(ByVal value As Boolean)
            MagCompass = value
            ' Heading layout: the two readouts are relabelled HDG and STW, and the CTS and XTE
            ' pairs are Hidden rather than Collapsed, so the other elements keep their positions.
            If value Then
                COGlabel.ShowText = My.Resources.strings.HDG
                SOGlabel.ShowText = My.Resources.strings.STW
                CTSlabel.Visibility = Windows.Visibility.Hidden
                XTElabel.Visibility = Windows.Visibility.Hidden
                CTSnum.Visibility = Windows.Visibility.Hidden
                XTEnum.Visibility = Windows.Visibility.Hidden
                BotLabel.Visibility = Visibility.Visible
            Else
                COGlabel.ShowText = My.Resources.strings.COG
                SOGlabel.ShowText = My.Resources.strings.SOG
                CTSlabel.Visibility = Windows.Visibility.Visible
                XTElabel.Visibility = Windows.Visibility.Visible
                CTSnum.Visibility = Windows.Visibility.Visible
                XTEnum.Visibility = Windows.Visibility.Visible
                BotLabel.Visibility = Visibility.Hidden
            End If
        End Set
    End Property
    Public Property TrueHeading() As Boolean
        Get
            Return TrueHeadingL
        End Get
        Set(ByVal value As Boolean)
            ' The label text also becomes the compass tooltip, so both say whether the heading is
            ' true or magnetic.
            TrueHeadingL = value
            If TrueHeadingL Then
                BotLabel.ShowText = My.Resources.strings.HDGtrue
            Else
                BotLabel.ShowText = My.Resources.strings.HDGmag
            End If
            Compass.ToolTip = BotLabel.ShowText
        End Set
    End Property
    Public Property XTEdir() As String
        ' sets the XTEdirection and sets label accordingly
        Get
            Return XTEDirL
        End Get
        Set(ByVal value As String)
            XTEDirL = value
            ' The text is rebuilt from both XTEL and XTEDirL, so setting XTE and XTEdir in either
            ' order ends with both shown; below 1 three decimals are used, e.g. 0.5 with direction
            ' R gives 0.500R, otherwise one, e.g. 2.34 gives 2.3R; an empty direction shows 0.
            If XTEL = -1 Then
                XTEnum.ShowText = "--"
                Exit Property
            End If
            If XTEDirL <> "" Then
                If XTEL < 1 Then
                    XTEnum.ShowText = Format(XTEL, "0.000") & XTEDirL
                Else
                    XTEnum.ShowText = Format(XTEL, "0.0") & XTEDirL
                End If
            Else : XTEnum.ShowText = "0"
            End If
        End Set
    End Property
    Public Property COG() As Single
        ' updates the compass heading and cog number readout
        Get
            Return COGL
        End Get
        Set(ByVal value As Single)
            COGL = value
            ' -1 only blanks the number and leaves the compass at its last heading; other values
            ' show as three whole digits, e.g. 7.4 becomes 007.
            If COGL = -1 Then
                COGnum.ShowText = "--"
                Exit Property
            End If
            Compass.Heading = COGL
            COGnum.ShowText = Format(COGL, "000")
        End Set
    End Property
    Public Property CTS() As Single
        ' updates the CTS number readout
        Get
            Return CTSL
        End Get
        Set(ByVal value As Single)
            CTSL = value
            ' The compass receives every value, including out-of-range ones such as the initial
            ' -1; only the readout turns values below 0 or above 360 into "--".
            Compass.CTS = CTSL
            If CTSL < 0 Or CTSL > 360 Then
                CTSnum.ShowText = "--"
            Else
                CTSnum.ShowText = Format(CTSL, "000")
            End If
        End Set
    End Property

    Public Property SOG() As Single
        ' updates the SOG  number readout
        Get
            Return SOGL
        End Get
        Set(ByVal value As Single)
            SOGL = value
            If SOGL = -1 Then
                SOGnum.ShowText = "--"
                Exit Property
            End If
            ' Below 10 two decimals are kept, e.g. 5.456 shows 5.46, and from 10 up one, e.g.
            ' 12.34 shows 12.3, so both show four characters.
            If SOGL < 10 Then
                SOGnum.ShowText = Format(SOGL, "0.00")
            Else
                SOGnum.ShowText = Format(SOGL, "0.0")
            End If
        End Set
    End Property

    Public Property XTE() As Single
        ' updates the XTE number readout
        Get
            Return XTEL
        End Get
        Set(ByVal value As Single)
            XTEL = value
            If XTEL = -1 Then
                XTEnum.ShowText = "--"
                Exit Property
            End If
            If XTEDirL <> "" Then
                If XTEL < 1 Then
                    XTEnum.ShowText = Format(XTEL, "0.000") & XTEDirL
                Else
                    XTEnum.ShowText = Format(XTEL, "0.0") & XTEDirL
                End If
            Else : XTEnum.ShowText = "0"
            End If
        End Set
    End Property
End Class
