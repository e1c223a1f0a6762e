' Shows the registration page from UserRegistration.html in the startup folder and records whether
' OK was pressed; IsReadOnly makes OK pale and disabled and hides Cancel.
Imports System.IO

Public Class UserRegistrationScalable

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim urlPath = "res://" & Application.StartupPath
        urlPath = Application.StartupPath
        urlPath = System.IO.Path.Combine(urlPath, "UserRegistration.html")

        _webBrowser.Navigate(urlPath)
    End Sub

    Public Property Agree As Boolean = False
    Public Property IsReadOnly As Boolean = False

    Private Sub ok_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok_Button.Click
        Agree = True
    End Sub

    ''' <summary>
    ''' Runs on every activation, so a change to IsReadOnly shows at the next activation.
    ''' </summary>
    Private Sub User_Registration_Scalable_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        BackColor = Color.White
        ok_Button.Visible = True
        ok_Button.BackColor = If(IsReadOnly, Color.WhiteSmoke, Color.Red)
        ok_Button.Enabled = Not IsReadOnly
        cancel_Button.Visible = Not IsReadOnly
    End Sub
End Class
