' Shows the about dialog with title, version, master-data version and license expiry, and also
' hosts hidden unlocks for pro mode and S mode. The key handler arms one of two flags from key
' chords. The logo and picture-box click handlers then check those flags and prompt for a
' password. Success sets a shared RootConstants mode flag and closes the dialog. S-mode passwords
' come from MakeDayPass, so they change with the current day of the month.
Imports VALVIRIO.SystemDrawing.Model
Imports System.ComponentModel

Public Class AboutCarrierDialog

#Region "メンバ変数"

    ' パスワードコマンドを入力されたか？(ON:入力済み)
    Private _commandPressed As Boolean = False
    ''' <summary>
    ''' Armed by Ctrl+IME-nonconvert and checked by the picture-box double-click, separately from
    ''' _commandPressed. It is cleared only by a wrong password.
    ''' </summary>
    Private _izmOnlyCmd As Boolean = False


#End Region

#Region "コンストラクタ"

    Public Sub New(ByVal root As Root)
        MyBase.New(root, True)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' この呼び出しの後で、初期化を追加します。
        initializeWindow(Me)

        ' タイトルを設定する。
        text = getString("D0010F0000")
        ' プロモードの場合はタイトルに追記する。
        If VALVIRIO.SystemDrawing.Model.RootConstants.IsProMode Then
            text &= " (ProMode)"
        End If
        ' Sモードの場合はタイトルに追記する。
        If VALVIRIO.SystemDrawing.Model.RootConstants.IsSMode Then
            text &= " (S Mode)"
        End If

        ' メッセージを変更する。
        titleLabel.Text = getString("D0010F0001")

        ' ロゴ画像を変更する。
        _LogoPictureBox.Size = New Size(150, 69)
        _LogoPictureBox.Image = My.Resources.Solvimex_Logo_Red_RGB
        improvePictureBox.Visible = False

        ' バージョンラベルを変更する。
        Dim v_programVersion As String() = Split(Application.ProductVersion.ToString(), ".")
        Dim version As String = ""
        If v_programVersion.Length >= 3 Then
            version = v_programVersion(0) & "." & v_programVersion(1) & "." & v_programVersion(2)
        End If

        Dim versionText = getString("D0083F0000") & " " & version & vbCrLf
        Dim masterVersion = FixedDatas.MasterDataVersion
        versionText &= getString("D0083F0001") & " " & masterVersion

        versionLabel.Text = versionText

        ' ライセンスの有効期限を取得
        Dim endDate As String = ""
        licenseLabel.Visible = True
        ' アクティベーションされていない場合の起動日を取得
        If Root.LicenseManager.IsRegist = False Then
            Dim path As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            Dim installDateTime As DateTime = Root.LicenseManager.GetFirstInstallDatetime()
            Dim activationDate As Date = DateAdd("d", 13, installDateTime.ToString("yyyy/MM/dd"))
            endDate = activationDate.ToShortDateString
        Else
            ' アクティベーションされている場合の有効期間
            endDate = Root.LicenseManager.UseExpirationdate.ToShortDateString
        End If
        licenseLabel.Text = "Expiration Date(JST) " & endDate

        'HelpTopicID設定
        root.SetHelpTopic(Me, VALVIRIO.SystemDrawing.Model.HelpTopicIDs.バージョン情報)

        ' プロモードラベルを表示する
        proModeLabel.Visible = True
        proModeLabel.Location = New Point(proModeLabel.Location.X, copyrightLabel.Location.Y + CInt(copyrightLabel.Height / 2) + If(endDate.Length > 0, 0, licenseLabel.Size.Height))
        _lcCheckLabel.BackColor = Color.Transparent

    End Sub

#End Region

#Region "private"
    Private Sub productNameLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub AboutDialog_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

    End Sub
    ''' <summary>
    ''' プロモード項目をクリックされた時
    ''' </summary>
    Private Sub proModeLabel_Click(sender As Object, e As EventArgs) Handles proModeLabel.Click
        ' The password prompt appears only while pro mode is off, so clicking again after
        ' unlocking does nothing.
        If Not VALVIRIO.SystemDrawing.Model.RootConstants.IsProMode Then
            ' パスワードダイアログコマンド
            Dim validationMessage As String = getString("D0001M0138")
            Dim input = PasswordDialog.Input(Me, validationMessage, "")

            ' パスワードが一致しない場合は抜ける
            If input <> "St_ProFunc" Then
                Exit Sub
            End If

            ' プロモードに設定し、終了する
            VALVIRIO.SystemDrawing.Model.RootConstants.IsProMode = True
            MessageBox.Show(getString("D0001M0136"), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Me.Close()
        End If
    End Sub

    Private Sub lcCheckLabel_Wclick(sender As Object, e As MouseEventArgs) Handles _lcCheckLabel.MouseDoubleClick

    End Sub

    ''' <summary>
    ''' キー入力された文字を設定
    ''' </summary>
    Private Sub AboutCarrierDialog_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' In S mode no key chord is recorded, so neither S-mode unlock path can be armed.
        If VALVIRIO.SystemDrawing.Model.RootConstants.IsSMode = True Then
            Exit Sub
        End If

        ' パスワード用に入力された文字を設定
        If Not _commandPressed Then
            If (e.Alt AndAlso e.Control AndAlso e.KeyCode = Keys.F1) Then
                _commandPressed = True
            End If
        End If
        If Not _izmOnlyCmd Then
            If (e.Control AndAlso e.KeyCode = Keys.IMENonconvert) Then
                _izmOnlyCmd = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sモードへの移行を行う
    ''' </summary>
    Private Sub _LogoPictureBox_Click(sender As Object, e As MouseEventArgs) Handles _LogoPictureBox.MouseClick
        ' A right-click prompts only after Ctrl+Alt+F1 has armed _commandPressed. A wrong password
        ' disarms the flag, so the chord must be pressed again before retrying.
        If _commandPressed AndAlso e.Button = MouseButtons.Right Then

            Dim dayPass As String = MakeDayPass()

            ' パスワードダイアログコマンド
            Dim validationMessage As String = getString("D0001M0176")
            Dim input = PasswordDialog.Input(Me, validationMessage, "")

            If input = dayPass Then
                VALVIRIO.SystemDrawing.Model.RootConstants.IsSMode = True
                MessageBox.Show(getString("D0001M0177"), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.Close()
            Else
                _commandPressed = False
            End If
        End If
    End Sub

    Private Sub PictureBox1_WClick(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDoubleClick
        If _izmOnlyCmd Then
            ' This path needs a right-button double-click, and it re-checks S mode because this
            ' flag may have been armed before S mode was set.
            If Not VALVIRIO.SystemDrawing.Model.RootConstants.IsSMode AndAlso e.Button = MouseButtons.Right Then
                Dim dayPass As String = MakeDayPass()

                ' パスワードダイアログコマンド
                Dim validationMessage As String = getString("D0001M0176")
                Dim input = PasswordDialog.Input(Me, validationMessage, "")

                If input = dayPass Then
                    VALVIRIO.SystemDrawing.Model.RootConstants.IsSMode = True
                    MessageBox.Show(getString("D0001M0177"), "Solvimex Selection Tool", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Me.Close()
                Else
                    _izmOnlyCmd = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' 日付によるパスワードの生成
    ''' </summary>
    Private Function MakeDayPass() As String
        Dim dayPass As String = ""

        ' Days 27 to 31 become the digits 1 to 5, so day 28 gives "2". Days 1 to 26 map to the
        ' letters A to Z through Chr(64 + n), so day 3 gives "C". The Mod and zero check only
        ' affect day 26, which stays 26 and gives "Z".
        Dim dayNumber As Integer = DateTime.Now.Day
        If dayNumber > 26 Then
            dayPass = (dayNumber - 26).ToString
        Else
            Dim mod26 As Integer = dayNumber Mod 26
            If mod26 = 0 Then
                mod26 = dayNumber
            End If
            ' A Char ignores the "C" format string, so this yields just the single letter.
            dayPass = String.Format("{0:C}", Chr(64 + mod26))
        End If

        ' The same fixed suffix follows the day-derived prefix. The result only matches while the
        ' local date's day is unchanged between the click and the comparison.
        Return dayPass & "1048_SFunc"
    End Function

#End Region

End Class
