Imports VALVIRIO.SystemDrawing.Model

''' <summary>
''' ユーザー登録
''' The registration form shown after the agreement (Root.userRegist). Registering sends the entries
''' to the licence server through LicenseManager; the form closes with OK only when the server
''' accepts. Previous closes it so that the agreement is shown again.
''' </summary>
Public Class UserRegistration
    Inherits DialogBaseBase

    ''' <summary>
    ''' Why the form is shown; sent with the entries.
    ''' </summary>
    Public Enum AccessTypes
        newRegistration
        reRegistration
        reclaimedReRegistration
        unsentReRegistration
    End Enum

    Private _accessType As AccessTypes

    Public Sub New(ByVal root As IDialogArgs, ByVal accessType As AccessTypes)
        MyBase.New(root)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        _accessType = accessType
        '共通処理で各コントロールのテキスト、Tag名を設定する
        Me.initializeWindow(Me)

        ' Anything but a new registration starts from the registration the server last gave.
        If accessType <> AccessTypes.newRegistration Then
            _firstNameTextBox.Text = _idlgArgs.LicenseManager.UserConfig.FName
            _lastNameTextBox.Text = _idlgArgs.LicenseManager.UserConfig.LName
        End If
    End Sub

#Region "property"
    ''' <summary>
    ''' Shows the Previous button.
    ''' </summary>
    Public Property CanPrevious As Boolean = False

    ''' <summary>
    ''' The form was left with the Previous button.
    ''' </summary>
    Public Property Previous As Boolean = False
#End Region

    ''' <summary>
    ''' The same form is shown again after Previous, so both are set each time it appears.
    ''' </summary>
    Private Sub UserRegistration_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Previous = False
            _previousButton.Visible = CanPrevious
        End If
    End Sub

    Private Sub _previousButton_Click(sender As Object, e As EventArgs) Handles _previousButton.Click
        Previous = True
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Every entry is needed. A refusal or a failed call shows the reason and keeps the form open.
    ''' </summary>
    Private Sub _registButton_Click(sender As Object, e As EventArgs) Handles _registButton.Click
        For Each entry As TextBox In {_firstNameTextBox, _lastNameTextBox, _companyTextBox, _mailTextBox}
            If entry.Text.Trim.Length = 0 Then
                entry.Focus()
                Return
            End If
        Next

        Dim errorMessage As String = ""
        Dim registData = New With {.accesstype = _accessType.ToString, .regid = _idlgArgs.LicenseManager.UserConfig.RegId,
                                   .fname = _firstNameTextBox.Text.Trim, .lname = _lastNameTextBox.Text.Trim,
                                   .company = _companyTextBox.Text.Trim, .mail = _mailTextBox.Text.Trim}
        _idlgArgs.LicenseManager.TryServerUserRegist(errorMessage, New ST.Common.ProductManage, registData)
        If errorMessage.Length > 0 Then
            MessageBox.Show(errorMessage, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
