' A modal compose dialog that gathers recipients, subject, body and an attachment path, validates
' them, and hands them back through its public properties. The constructor keeps the contacts and
' accounts, binds the accounts to the combo box and applies the caller's address. Load clears the
' fields and shows any attachment that was passed in. Send runs inputCheck and, only when it
' returns an empty string, copies the text boxes into the properties and closes with OK, so
' callers should read those properties only after an OK result.
Imports MapiMailClient.MapiClient
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model

Public Class NewEmail
    Inherits DialogBaseBase

    Private outlookContacts As List(Of ContactEntity) = Nothing
    Private accountList As List(Of String) = Nothing

    Protected _root As IDialogArgs = Nothing

    Public Property MyMailAddress As String = ""
    Public Property ToAddress As String = ""
    Public Property CcAddress As String = ""
    Public Property BccAddress As String = ""
    Public Property Subject As String = ""
    Public Property Attachement As String = ""
    Public Property Body As String = ""

    Public Sub New(ByVal root As IDialogArgs, contacts As List(Of ContactEntity), accounts As List(Of String), myMailAddress As String, Optional attachment As String = "")
        MyBase.New(root)

        _root = root

        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        initializeWindow(Me)

        outlookContacts = contacts
        accountList = accounts
        accountComboBox.DataSource = accountList
        Me.MyMailAddress = myMailAddress
        ' The caller's address is applied after the DataSource is bound, so the list is already in
        ' place when it is set.
        Me.accountComboBox.Text = Me.MyMailAddress
        Me.Attachement = attachment
    End Sub

    Private Sub NewEmail_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        toTextBox.Text = ""
        ccTextBox.Text = ""
        bccTextBox.Text = ""
        subjectTextBox.Text = ""
        ' The passed-in attachment must be copied to the text box before Attachement is reset
        ' below, or it would be lost.
        attachementTextBox.Text = Attachement
        ToAddress = ""
        CcAddress = ""
        BccAddress = ""
        Subject = ""
        Attachement = ""
        Body = ""

        toTextBox.Focus()
        ' An empty account address, such as "", disables sending until an account is chosen.
        sendButton.Enabled = Me.MyMailAddress.Length > 0
    End Sub

    Private Sub adressBookButton_Click(sender As Object, e As EventArgs) Handles adressBookButton.Click
        ' The dialog starts from the current To, Cc and Bcc text. Its results are copied back only
        ' on OK, so cancelling keeps what was already typed.
        Dim address As New AddressBook(_root, outlookContacts, toTextBox.Text, ccTextBox.Text, bccTextBox.Text)
        address.ShowDialog()
        If (address.DialogResult = DialogResult.OK) Then
            toTextBox.Text = address.ToAddress
            ccTextBox.Text = address.CcAddress
            bccTextBox.Text = address.BccAddress
        End If

        ' ShowDialog does not dispose the form, so it is disposed explicitly here.
        address.Dispose()
    End Sub

    Private Sub attachButton_Click(sender As Object, e As EventArgs) Handles attachButton.Click
        attachementSelect()
    End Sub

    Private Sub accountComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles accountComboBox.SelectedIndexChanged
        Me.MyMailAddress = accountComboBox.Text
        sendButton.Enabled = Me.MyMailAddress.Length > 0
    End Sub

    Private Sub sendButton_Click(sender As Object, e As EventArgs) Handles sendButton.Click
        Dim retStr As String = inputCheck()
        If (retStr.Length = 0) Then
            ToAddress = toTextBox.Text
            CcAddress = ccTextBox.Text
            BccAddress = bccTextBox.Text
            Subject = subjectTextBox.Text
            Attachement = attachementTextBox.Text
            Body = bodyTextBox.Text
            ' Setting DialogResult before Close is what lets the caller tell a send apart from a
            ' cancel.
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Else
            MessageBox.Show(retStr)
        End If
    End Sub

    Private Sub attachementTextBox_DoubleClick(sender As Object, e As EventArgs) Handles attachementTextBox.DoubleClick
        attachementSelect()
    End Sub

    Private Sub attachementSelect()
        Dim fileSelect As New OpenFileDialog()
        ' Only files with the .tcst extension can be picked.
        fileSelect.Filter = "Selection Tool Project Files|*.tcst"
        If (fileSelect.ShowDialog() = DialogResult.OK) Then
            attachementTextBox.Text = fileSelect.FileName
        End If

        fileSelect.Dispose()
        fileSelect = Nothing
    End Sub

    ''' <summary>
    ''' Returns the first failing message in this order: empty To, Subject or Body, then the address
    ''' checks for To, Cc and Bcc. An empty result means all checks passed. Comparing each condition
    ''' to bFLG, which is True, is the same as testing the condition on its own.
    ''' </summary>
    Private Function inputCheck() As String

        Dim retStr As String = ""
        Dim bFLG As Boolean = True

        If (toTextBox.Text.Length = 0) = bFLG Then
            retStr = ResourceUtility.GetInstance().GetString("D0117M0001")
        ElseIf (subjectTextBox.Text.Length = 0) = bFLG Then
            retStr = ResourceUtility.GetInstance().GetString("D0117M0002")
        ElseIf (bodyTextBox.Text.Length = 0) = bFLG Then
            retStr = ResourceUtility.GetInstance().GetString("D0117M0003")
        ElseIf (MapiClient.MailInputCheck(toTextBox.Text) = False) = bFLG Then
            retStr = ResourceUtility.GetInstance().GetString("D0117M0004")
        ElseIf (MapiClient.MailInputCheck(ccTextBox.Text) = False) = bFLG Then
            retStr = ResourceUtility.GetInstance().GetString("D0117M0005")
        ElseIf (MapiClient.MailInputCheck(bccTextBox.Text) = False) = bFLG Then
            retStr = ResourceUtility.GetInstance().GetString("D0117M0006")
        End If

        Return retStr
    End Function


End Class
