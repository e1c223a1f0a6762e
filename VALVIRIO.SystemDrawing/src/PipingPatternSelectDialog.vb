' Modal dialog for choosing between the normal and branch piping patterns, through either the
' option buttons or their pictures. The caller sets Message before showing the dialog, then reads
' SelectPattern once ShowDialog returns OK.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Public Class PipingPatternSelectDialog
#Region " プロパティー "
    Public Property Message As String = ""
    ''' <summary>
    ''' Anything other than the normal button being checked yields branch.
    ''' </summary>
    Public ReadOnly Property SelectPattern As PipingPattern
        Get
            If Me.NormalButton.Checked Then
                Return PipingPattern.normal
            Else
                Return PipingPattern.branch
            End If
        End Get
    End Property

#End Region

    Public Sub New()

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MyBase.initializeWindow(Me)

        Me.StartPosition = FormStartPosition.CenterParent

    End Sub

    ''' <summary>
    ''' Runs on Shown, so Message must be assigned before the dialog is displayed.
    ''' </summary>
    Public Sub meLoad(ByVal seder As Object, ByVal e As EventArgs) Handles Me.Shown

        ' Breaks each caption before "(" so the bracketed part sits on its own line.
        Me.NormalButton.Text = Me.NormalButton.Text.Replace("(", ChrW(13) + ChrW(10) + "(")
        Me.BranchButton.Text = Me.BranchButton.Text.Replace("(", ChrW(13) + ChrW(10) + "(")

        Me.TopPanel.BackColor = SystemColors.Control
        Me.MessagePanel.BackColor = Color.White
        Me.BottomPanel.BackColor = SystemColors.Control
        Me.TableLayoutPanel1.BackColor = SystemColors.Control

        Me.MessageLabel.Text = ""
        Me.MessageLabel.Text = Message
        ' With no message, the form shrinks by the panel's height so no blank band remains.
        If Message.Length = 0 Then
            Me.Height -= Me.MessagePanel.Height
            Me.MessagePanel.Hide()
        End If


    End Sub

    ''' <summary>
    ''' Clicking a picture checks its matching option button.
    ''' </summary>
    Private Sub normalPicture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles normalPicture.Click
        Me.NormalButton.Checked = True
    End Sub

    Private Sub brabchPicture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles brabchPicture.Click
        Me.BranchButton.Checked = True
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Setting DialogResult makes ShowDialog return OK to the caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
