' Builds a localized notice about a usage period measured in days. The constructor fills the
' caption, both button captions and the message from resource strings, each formatted with the day
' count. Clicking the update button closes the dialog with OK.
Imports MultiLanguageUtility
Public Class ExpirationDateDialog

    Public Sub New(ByVal usePeriodDay As Integer)
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.Text = ResourceUtility.GetInstance.GetString("D0001F1242")
        Me._updateButton.Visible = True
        Me._updateButton.Text = String.Format(ResourceUtility.GetInstance.GetString("D0001F1330"), usePeriodDay.ToString())
        Me._confirmButton.Text = String.Format(ResourceUtility.GetInstance.GetString("D0001F1331"), usePeriodDay.ToString())

        ' Two formatted resource strings are joined with a CRLF, so the label shows them as two
        ' lines.
        Me._ExpirationDateLabel.Text = String.Format(ResourceUtility.GetInstance.GetString("D0001F1237"), usePeriodDay.ToString()) + vbCrLf + String.Format(ResourceUtility.GetInstance.GetString("D0001F1329"), usePeriodDay.ToString())
    End Sub

    Private Sub _updateButton_Click(sender As System.Object, e As System.EventArgs) Handles _updateButton.Click
        ' Setting DialogResult on a modal form closes it and makes ShowDialog return OK.
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
