' Lets the user edit the proxy settings held in a ProxyOptionAgrs object. On load, RefreshDisplay
' copies the stored values into the radio buttons, the address and port boxes, and the credential
' boxes. The CheckedChanged handlers chain together: switching away from manual setup unticks the
' credential box, and that handler then disables and empties the user ID and password. OK writes
' the controls back into the same object the caller passed in. Cancel leaves that object
' untouched.
Imports System.Windows.Forms
Imports ST.Common.ProductManageArgs
Imports VALVIRIO.SystemDrawing.Model

Public Class ProxyOptionDialog
    Inherits DialogBaseBase

    ''' <summary>
    ''' The object passed here is the one that OK later edits in place, so the caller sees the
    ''' results through its own reference.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByVal proxyOption As ProxyOptionAgrs)
        MyBase.New(root)
        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        Me.ProxyOption = proxyOption
        '共通処理で各コントロールのテキスト、Tag名を設定する
        Me.initializeWindow(Me)

        ' The title is looked up by key through the base class only after initializeWindow has set
        ' up the controls.
        Dim title As String = Me.getString("D0064F0022")
        Me.Text = title
    End Sub
#Region "property"
    Private _ProxyOption As ProxyOptionAgrs = Nothing
    Public Property ProxyOption() As ProxyOptionAgrs
        Get
            Return _ProxyOption
        End Get
        Set(ByVal value As ProxyOptionAgrs)
            _ProxyOption = value
        End Set
    End Property

#End Region

#Region "open close"
    ''' <summary>
    ''' ProxyOption and its address, user ID and password must be non-null here, since their lengths
    ''' are read.
    ''' </summary>
    Private Sub OptionDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.RefreshDisplay()
    End Sub

#End Region

#Region " swithing change"
    ''' <summary>
    ''' Both radio buttons in the pair are handled, so the panel follows whichever one changed. Its
    ''' enabled state depends only on _hasProxy.
    ''' </summary>
    Private Sub ProxySwithing(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _hasProxy.CheckedChanged, _standard.CheckedChanged
        _proxyPanel.Enabled = _hasProxy.Checked
        If _proxyPanel.Enabled = False Then
            ' Unticking runs its handler, which disables and empties the user ID and password
            ' boxes.
            _needCertificateCheckBox.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Choosing the system setting disables manual address entry and the credential box.
    ''' </summary>
    Private Sub SetupSwitching(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _setupFromIE.CheckedChanged, _setupMyself.CheckedChanged
        _proxySetupPanel.Enabled = _setupMyself.Checked
        _needCertificateCheckBox.Enabled = _setupMyself.Checked
        If _setupMyself.Checked = False Then
            _needCertificateCheckBox.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' This also runs when code sets Checked, for example from RefreshDisplay or the two handlers
    ''' above.
    ''' </summary>
    Private Sub _needCertificateCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _needCertificateCheckBox.CheckedChanged
        _proxyUserID.Enabled = _needCertificateCheckBox.Checked
        _proxyUserPass.Enabled = _needCertificateCheckBox.Checked
        If _needCertificateCheckBox.Checked = False Then
            _proxyUserID.Text = ""
            _proxyUserPass.Text = ""
        End If
    End Sub

#End Region

#Region " input check"


#End Region

#Region "OK Cancel"

    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _ok.Click
        ' The address and credentials are still written when no proxy is chosen, as long as manual
        ' setup is selected.
        ProxyOption.ProxyUse = _hasProxy.Checked
        ProxyOption.ProxyFromSystemProperty = _setupFromIE.Checked
        If ProxyOption.ProxyFromSystemProperty = False Then
            Dim address As String = "http://"
            address = address & _proxyAddress.Text
            address = address & ":"
            address = address & _proxyPort.Text

            ProxyOption.ProxyAddress = address
            ProxyOption.ProxyUserID = _proxyUserID.Text
            ProxyOption.ProxyUserPassWord = _proxyUserPass.Text
        Else
            ' With the system setting, the stored address is kept as it was, but the credentials
            ' are cleared.
            ProxyOption.ProxyUserID = ""
            ProxyOption.ProxyUserPassWord = ""
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK


        Me.Close()

    End Sub

    ''' <summary>
    ''' Cancel closes without writing anything to ProxyOption.
    ''' </summary>
    Private Sub _cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancel.Click
        Me.Close()
    End Sub

#End Region

#Region " change display"
    Public Sub RefreshDisplay()
        If ProxyOption.ProxyUse = True Then
            _hasProxy.Checked = True
        Else
            _standard.Checked = True
        End If

        If ProxyOption.ProxyFromSystemProperty = True Then
            _setupFromIE.Checked = True
        Else
            _setupMyself.Checked = True
        End If


        Dim address As String = ProxyOption.ProxyAddress
        If address.Length > 0 Then
            If InStr(address, "http://") >= 0 Then
                address = Replace(address, "http://", "")
                _proxyAddress.Text = Split(address, ":")(0)
                If InStr(address, ":") > 0 Then
                    _proxyPort.Text = Split(address, ":")(1)
                End If
            End If
        End If

        ' The box is ticked only when both a user ID and a password are stored. The texts are
        ' assigned after it because unticking empties both boxes.
        _needCertificateCheckBox.Checked = ProxyOption.ProxyUserID.Length > 0 AndAlso ProxyOption.ProxyUserPassWord.Length > 0
        _proxyUserID.Text = ProxyOption.ProxyUserID
        _proxyUserPass.Text = ProxyOption.ProxyUserPassWord

        ' The "$1" placeholder is replaced with a fixed host name. After the first call the
        ' placeholder is gone, so later calls change nothing.
        _guideLabel.Text = _guideLabel.Text.Replace("$1", "selection-tool.example")
    End Sub

#End Region

End Class
