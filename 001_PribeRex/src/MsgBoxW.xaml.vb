Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' Message box for the Talk menu
''' </summary>
Partial Public Class MsgBoxW
    Inherits System.Windows.Window

    Dim isInput As Boolean = False
    ''' <summary>
    ''' 0 means neither button was pressed. 1 is OK and 2 is Cancel.
    ''' </summary>
    Dim Rvalue As Integer = 0

    ''' <summary>
    ''' Message box to display the Talk information -- new version of all Message boxes.
    ''' </summary>
    ''' <param name="title">The title that is displayed in the box</param>
    ''' <param name="text">The text displayed.</param>
    ''' <param name="Cancel_But">If true, shows the cancel button. If false, does not show 
    ''' the cancel button. THis parameter is always required.</param>
    Public Sub New(ByVal title As String, ByVal text As String, ByVal Cancel_But As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Main.Title = title
        MyText.Text = text
        ' Cancel starts Hidden rather than Collapsed, so it keeps its space and OK stays in place
        ' either way.
        If Cancel_But Then
            Cancel.Visibility = System.Windows.Visibility.Visible
        End If
    End Sub

    Private Sub OKBut_Click() Handles OKBut.Click
        Rvalue = 1
        ' Hide ends ShowDialog but keeps the window, so ReturnValue and Rtext can still be read
        ' afterwards.
        Hide()
    End Sub

    Private Sub Cancel_Click() Handles Cancel.Click
        Rvalue = 2
        Hide()
    End Sub

    ''' <summary>
    ''' Permits access to the return values for the Box
    ''' </summary>
    ''' <value>NB There is no setting value - read only property</value>
    ''' <returns>Sets Rvalue which by default is set to zero. 1 = OK, 2 = Cancel (cross)</returns>
    Public ReadOnly Property ReturnValue() As Integer
        Get
            Return Rvalue
        End Get
    End Property

    ''' <summary>
    ''' Permits access to the Input box
    ''' </summary>
    ''' <value>Turns the input box on and off and also hides it as need be.
    ''' Sets the height an opacity for the group of controls that make up the input.
    ''' </value>
    ''' <returns>Returns 'true' if the input mode is active (i.e. Talk input or EDIT)</returns>
    Public Property InputBox() As Boolean
        Get
            Return isInput
        End Get
        Set(ByVal value As Boolean)
            isInput = value
            If isInput Then
                ' The extra 50 gives the Auto input row room without squeezing the text row. 150
                ' matches the XAML height.
                Main.Height = 200
                TInput.Opacity = 1
            Else
                TInput.Opacity = 0
                Main.Height = 150
            End If
        End Set
    End Property

    ''' <summary>
    ''' The text property for the input box
    ''' </summary>
    ''' <value>Text contained in the input box</value>
    ''' <returns>Text</returns>
    Public Property Rtext() As String
        Get
            Return TInput.Text
        End Get
        Set(ByVal value As String)
            TInput.Text = value
        End Set
    End Property

    Private Sub MsgBoxW_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If isInput Then
            ' The focus is given only on load, so InputBox must be set before the dialog is shown.
            TInput.Focus()
        End If
    End Sub
End Class
