' Shows the product name, logo and version, then raises CloseSplash after a delay. The constructor
' and the Shown handler use the interval only when it is positive, so otherwise the timer is not
' started here. Tick disables the timer before raising the event. Holding Shift during
' construction sets ShowWithKeyPress.
Partial Public Class SplashScreen
    Public Event CloseSplash()
    Private _interval As Integer

    Public Sub New(ByVal root As Root, Optional interval As Integer = 1500)
        InitializeComponent()
        _interval = interval
        If _interval > 0 Then
            splashTimer.Interval = _interval
        End If
        productNameLabel.Text = "Selection Tool"
        _LogoPictureBox.Image = Belsara.Properties.Resources.Solvimex_Logo_Red_RGB

        Dim ver() As String = Split(Application.ProductVersion.ToString, ".")
        Dim verStr As String = ""
        If ver.Length >= 3 Then
            verStr = ver(0) & "." & ver(1) & "." & ver(2)
        End If
        Dim vers As String = "Program Version " & verStr
        versionLabel.Text = vers

        If ((Control.ModifierKeys And Keys.Shift) = Keys.Shift) Then
            ShowWithKeyPress = Keys.Shift
        End If
    End Sub
    Private _ShowWithKeyPress As Keys
    Public Property ShowWithKeyPress As Keys
        Get
            Return _ShowWithKeyPress
        End Get
        Set(value As Keys)
            _ShowWithKeyPress = value
        End Set
    End Property

    Private Sub SplashScreen_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        If _interval > 0 Then
            splashTimer.Enabled = True
        End If
    End Sub

    Private Sub splashTimer_Tick(sender As System.Object, e As System.EventArgs) Handles splashTimer.Tick
        ' Disabled first so the event is raised once, not on every later tick.
        splashTimer.Enabled = False
        RaiseEvent CloseSplash()
    End Sub
End Class
