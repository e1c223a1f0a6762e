Public Class OutputProfileProperty
    Inherits DialogBase

    ''' <summary>
    ''' プロファイル名
    ''' </summary>
    Public Property ProfileName As String = ""

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root"></param>
    ''' <param name="name"></param>
    Public Sub New(ByVal root As Root, Optional ByVal name As String = "")
        MyBase.New(root, False)
        InitializeComponent()

        MyBase.InitializeForm()
        MyBase.initializeWindow(Me)

        Me.Text = getString("D0069F0002")

        profileNameTextBox.Text = name
        ' Setting an empty name raises no TextChanged, so OK must also be disabled here.
        ' Whitespace-only names count as blank.
        okButton.Enabled = (Not String.IsNullOrWhiteSpace(name))
    End Sub

    ''' <summary>
    ''' テキストボックスの内容が変更された時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub profileNameTextBox_TextChanged(sender As Object, e As EventArgs) Handles profileNameTextBox.TextChanged
        If String.IsNullOrWhiteSpace(profileNameTextBox.Text) Then
            'テキストボックスが空になった場合OKボタンを押せなくする
            okButton.Enabled = False
            Return
        End If

        okButton.Enabled = True
    End Sub

    ''' <summary>
    ''' OKボタン押下
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub okButton_Click(sender As Object, e As EventArgs) Handles okButton.Click
        ' The button's DialogResult closes the dialog. On Cancel, ProfileName keeps its empty
        ' default.
        ProfileName = profileNameTextBox.Text
    End Sub
End Class
