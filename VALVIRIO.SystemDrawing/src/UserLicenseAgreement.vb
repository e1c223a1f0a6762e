''' <summary>
''' Shows a privacy-notice dialog and records whether the user accepted it. Agree starts False and
''' only the OK click sets it True. Each time the form is activated, the Activated handler rebuilds
''' the title, layout and button states. IsReadOnly must be set before the form is shown so that the
''' handler can disable OK and hide Cancel.
''' </summary>
Public Class UserLicenseAgreement
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase

    ''' <summary>
    ''' Defaults are set here, so a caller that sets IsReadOnly afterwards still takes effect at
    ''' activation.
    ''' </summary>
    Public Sub New()
        Agree = False
        IsReadOnly = False
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

#Region "プロパティ"
    ''' <summary>
    ''' 確認の有無
    ''' </summary>
    Public Property Agree As Boolean
    ''' <summary>
    ''' When True, OK is greyed and disabled and Cancel is hidden, so the notice can be viewed but
    ''' not accepted.
    ''' </summary>
    Public Property IsReadOnly As Boolean

#End Region

    Private Sub UserLicenseAgreement_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ok_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ok_Button.Click
        ' This is the only assignment of True, and nothing in this class resets it.
        Agree = True
    End Sub

    ''' <summary>
    ''' This runs on every activation, not once, so any visibility or size changes made elsewhere
    ''' are overwritten whenever the window regains focus.
    ''' </summary>
    Private Sub UserLicenseAgreement_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        titleLabel.Text = "User registration of Solvimex Selection Tool / Privacy Notice"
        titleLabel.ForeColor = System.Drawing.Color.Black
        labelBodyOther.Visible = True
        labelBodyOtherBold.Visible = True
        labelBodyOtherBold.BringToFront()
        privacy3LinkLabel.Visible = True
        privacy3LinkLabel.BringToFront()
        bodyLabel4.Visible = False
        contactTextBox.Visible = False
        bodyLabel5.Visible = False
        privacy2LinkLabel.Visible = False

        ' A fixed size and fixed button positions replace the designer layout.
        Me.Size = New Size(675, 450)
        ok_Button.Location = New Point(68, 360)
        cancel_Button.Location = New Point(200, 360)
        Me.BackColor = Color.White
        ok_Button.Visible = True
        ok_Button.BackColor = If(IsReadOnly, System.Drawing.Color.WhiteSmoke, Color.Red)
        ok_Button.Enabled = If(IsReadOnly, False, True)
        cancel_Button.Visible = If(IsReadOnly, False, True)
    End Sub

    Private Sub privacy1LinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles privacy1LinkLabel.LinkClicked
        System.Diagnostics.Process.Start("http://www.vendor.example/global/privacy.htm")
    End Sub

    Private Sub privacy2LinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles privacy2LinkLabel.LinkClicked
        ' privacy2LinkLabel is hidden on activation, so this handler is normally unreachable.
        System.Diagnostics.Process.Start("http://www.vendor.example/global/privacy.htm")
    End Sub

    Private Sub privacy3LinkLabel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles privacy3LinkLabel.LinkClicked
        System.Diagnostics.Process.Start("http://www.vendor.example/global/privacy-selection_tool.htm")
    End Sub


End Class
