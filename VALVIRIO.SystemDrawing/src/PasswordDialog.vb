''' <summary>
''' Text prompt whose shared Input method shows it modally over owner and returns the typed text, or
''' an empty string when the dialog ends any other way.
''' </summary>
Public Class PasswordDialog
    Public Sub New(ByVal title As String, ByVal msg As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me._nameLabel.Text = title
        Me.Text = title

    End Sub

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        ' With an empty box, OK does nothing and the dialog stays open, so OK never returns empty
        ' text.
        If 0 < Me._nameTextBox.Text.Length Then
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End If
    End Sub

    Public Shared Function Input(ByVal owner As System.Windows.Forms.IWin32Window, ByVal title As String, ByVal msg As String) As String

        Dim password As PasswordDialog
        password = New PasswordDialog(title, msg)

        If DialogResult.OK = password.ShowDialog(owner) Then
            Return password._nameTextBox.Text
        Else
            ' Because OK requires non-empty text, an empty result here means the user did not
            ' confirm.
            Return ""
        End If
    End Function

End Class
