' Lets the user edit a set of text templates, one tab per template, and hands the edited copies
' back through ReturnInfo. The constructor copies the caller's entries, labels the tabs and drops
' Note tabs that have no caption. The load handler picks the first entry to show, and Initial
' pushes that entry into the editors. Only the save button writes the editors back into the copy,
' through SaveTemp. dataCheck compares the editors with the stored copy, so switching tabs or
' closing asks before unsaved edits are dropped.
Imports VALVIRIO.SystemDrawing.Model
Public Class TextTemplateDialog
    Inherits DialogBase

    ''' <summary>
    ''' Used for control captions and message texts. It is fetched lazily in SetFont, which the
    ''' constructor runs before any handler can need it.
    ''' </summary>
    Private _langUty As MultiLanguageUtility.ResourceUtility = Nothing
    ''' <summary>
    ''' Set at the start of construction and cleared by SetFont. While it is True, the text box
    ''' Validating check is skipped.
    ''' </summary>
    Private _loadaing As Boolean = False
    ''' <summary>
    ''' Working copies addressed by template index: every lookup goes through Item(idx), so entry i
    ''' is assumed to hold the template whose Index is i.
    ''' </summary>
    Private _returnInfos As List(Of TextTempInfo)

    ''' <summary>
    ''' The template currently loaded into the editors. The reset button visibility, the save-button
    ''' rule and the tab-change prompt all read it.
    ''' </summary>
    Private _editIndex As GlobalModule.TextTempIndex = GlobalModule.TextTempIndex.Note1

    Public ReadOnly Property ReturnInfo As List(Of TextTempInfo)
        Get
            Return _returnInfos
        End Get
    End Property

    ''' <summary>
    ''' temps must list templates in index order, because both the tab pages and the returned list
    ''' are addressed by each entry's Index.
    ''' </summary>
    Public Sub New(root As Root, temps As List(Of TextTempInfo))
        MyBase.New(root)

        '    起動中設定
        _loadaing = True

        '    この呼び出しはデザイナーで必要です。
        InitializeComponent()

        Me.StartPosition = FormStartPosition.CenterScreen

        SetFont(Me)

        ' Tabs are removed only after the loop, so TabPages.Item(ret.Index) still follows the enum
        ' order while the labels are set.
        Dim removes As New List(Of TabPage)

        _returnInfos = New List(Of TextTempInfo)

        '    画面項目設定
        For Each temp As TextTempInfo In temps
            ' Edits land in these new objects rather than in the caller's entries, which is what
            ' ReturnInfo hands back.
            Dim ret As New TextTempInfo(temp.Index)
            ret.Import(temp)
            _returnInfos.Add(ret)

            '    タブの設定    
            _tempTab.TabPages.Item(ret.Index).Text = ret.ToString
            ' The Tag keeps the template index because removing tabs shifts positions. GetIndex
            ' reads this Tag, not the tab position.
            _tempTab.TabPages.Item(ret.Index).Tag = ret.Index

            ' Only Note templates are optional: a Note with an empty caption loses its tab, while
            ' every other template keeps its tab.
            Select Case ret.Index
                Case GlobalModule.TextTempIndex.Note1, GlobalModule.TextTempIndex.Note2, GlobalModule.TextTempIndex.Note3
                    If String.IsNullOrEmpty(ret.Caption) Then
                        removes.Add(_tempTab.TabPages.Item(ret.Index))
                    End If
            End Select
        Next

        '    不要項目は画面から削除
        For Each [rem] As TabPage In removes
            _tempTab.TabPages.Remove([rem])
        Next

    End Sub

    ''' <summary>
    ''' Walks the control tree recursively, giving each control the same 9-point Arial font. When a
    ''' control's Tag is set, its Text is replaced by the resource string keyed by that Tag. Each
    ''' call clears the startup flag when it finishes, which lets Validating checks run from then
    ''' on.
    ''' </summary>
    Private Sub SetFont(item As Control)

        Dim newFont As New Font("Arial", 9)

        If _langUty Is Nothing Then
            _langUty = MultiLanguageUtility.ResourceUtility.GetInstance()
        End If

        For Each cntr As Control In item.Controls

            cntr.Font = newFont
            If cntr.Tag IsNot Nothing Then
                cntr.Text = _langUty.GetString(cntr.Tag.ToString)
            End If

            If cntr.HasChildren Then
                SetFont(cntr)
            End If
        Next
        '    起動中解除
        _loadaing = False

    End Sub


    '%Property％%作成日:2013/03/26%>>
    Private Sub Me_load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        '初期表示設定
        _editIndex = GlobalModule.TextTempIndex.Free1

        ' Falls back to Free1 unless a Note template has a caption. For example, with Note1 empty
        ' and Note2 holding text, Note2 is shown first. The loop relies on Note1 to Note3 being
        ' consecutive values.
        For i = GlobalModule.TextTempIndex.Note1 To GlobalModule.TextTempIndex.Note3
            If Not String.IsNullOrEmpty(_returnInfos.Item(i).Caption) Then
                _editIndex = i
                Exit For
            End If
        Next

        Initial(_editIndex)

    End Sub


    ''' <summary>
    ''' The label font keeps the stored name and style at a fixed 9 points, while the size lives
    ''' separately in the numeric box. Changing the text fires TextChanged, which updates the save
    ''' button for the new entry.
    ''' </summary>
    Private Sub Initial(idx As GlobalModule.TextTempIndex)

        '    画面項目を出力する
        _editTextBox.Text = _returnInfos.Item(idx).Caption
        Dim fnt As New Font(_returnInfos.Item(idx).UseFont.Name, 9, _returnInfos.Item(idx).UseFont.Style)

        _fontNameLabel.Font = fnt
        _fontNameLabel.Text = _returnInfos.Item(idx).UseFont.Name
        _fontHeightNum.Value = _returnInfos.Item(idx).FontHeight
        _colorLabel.ForeColor = _returnInfos.Item(idx).ForeColor
        _colorLabel.BackColor = _returnInfos.Item(idx).BackColor

        ' An alignment outside these three cases leaves the radio buttons as they were.
        Select Case _returnInfos.Item(idx).TextAlign
            Case Belnedex.DrawingObjects.SdoTextHAlignTypes.左揃え
                _alignLeftRadio.Checked = True
            Case Belnedex.DrawingObjects.SdoTextHAlignTypes.中央揃え
                _alignCenterRadio.Checked = True
            Case Belnedex.DrawingObjects.SdoTextHAlignTypes.右揃え
                _alignRightRadio.Checked = True
        End Select

        _viewFrameCheck.Checked = _returnInfos.Item(idx).ViewFrame

        ' This reads _editIndex rather than idx; both callers pass _editIndex. Only Note templates
        ' have default text to reset to.
        Select Case _editIndex
            Case GlobalModule.TextTempIndex.Note1, GlobalModule.TextTempIndex.Note2, GlobalModule.TextTempIndex.Note3
                _resetToDefaultButton.Visible = True
            Case Else
                _resetToDefaultButton.Visible = False
        End Select

    End Sub


    Private Sub _editTextBox_TextChanged(sender As Object, e As EventArgs) Handles _editTextBox.TextChanged

        ' A Note template cannot be saved with empty text, matching the constructor's removal of
        ' captionless Note tabs. Other templates can be saved empty.
        Select Case _editIndex
            Case GlobalModule.TextTempIndex.Note1, GlobalModule.TextTempIndex.Note2, GlobalModule.TextTempIndex.Note3
                _saveBtn.Enabled = _editTextBox.Text.Length > 0
            Case Else
                _saveBtn.Enabled = True
        End Select
    End Sub

    '    20131016 追加_testarea begin
    Private Sub _editTextBox_Check(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles _editTextBox.Validating

        '起動中はチェックしない
        If _loadaing Then
            Exit Sub
        End If

        ' Skipping the check while the cancel button has focus lets the user leave without being
        ' held by invalid text.
        If Me._cancelButton.Focused Then
            Exit Sub
        End If

        ' Texts of 50 characters or fewer always pass. A longer text must have at most 50 lines,
        ' and no line may exceed 50 characters. For example, one 60-character line fails with a
        ' message quoting that line, while three 30-character lines (90 in all) pass.
        If _editTextBox.Text.Length > 50 Then
            Dim strLine() As String = Split(_editTextBox.Text, ControlChars.NewLine)

            If strLine.Length > 50 Then
                MsgBox(_langUty.GetString("D0121M0002"))
                e.Cancel = True
            Else
                ' Each over-long line gets its own message, and then the focus change is
                ' cancelled.
                For Each strTemp In strLine
                    If strTemp.Length > 50 Then
                        MsgBox(_langUty.GetString("D0121M0003") + vbNewLine + strTemp)
                        e.Cancel = True
                    End If
                Next
            End If
        End If
    End Sub
    '    20131016 追加_testarea end

    Private Sub _fontSelectButton_Click(sender As Object, e As EventArgs) Handles _fontSelectButton.Click

        ' Min and max size are both 9, so the dialog only chooses name and style; the height comes
        ' from _fontHeightNum.
        Dim fd As New FontDialog

        fd.Font = _fontNameLabel.Font
        fd.ShowColor = False
        fd.MaxSize = 9
        fd.MinSize = 9

        If fd.ShowDialog = DialogResult.OK Then
            _fontNameLabel.Font = fd.Font
            _fontNameLabel.Text = fd.Font.Name
        End If
    End Sub

    ''' <summary>
    ''' Shared by both colour buttons, with sender deciding which colour to edit. _colorLabel holds
    ''' both the foreground and background values that SaveTemp stores.
    ''' </summary>
    Private Sub SetColor(sender As System.Object, e As System.EventArgs) Handles _backColorBtn.Click, _foreColorBtn.Click

        Dim isFore As Boolean = sender Is _foreColorBtn

        Dim cd As New ColorDialog()

        cd.Color = If(isFore = True, _colorLabel.ForeColor, _colorLabel.BackColor)
        If cd.ShowDialog = DialogResult.OK Then
            If isFore Then
                _colorLabel.ForeColor = cd.Color
            Else
                _colorLabel.BackColor = cd.Color
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs before the tab changes. If the shown entry differs from its stored copy, No keeps the
    ''' current tab. Yes lets the change go ahead, and SelectedIndexChanged then reloads the
    ''' editors, dropping the unsaved edits.
    ''' </summary>
    Private Sub TempTab_Canging(sender As Object, e As TabControlCancelEventArgs) Handles _tempTab.Selecting

        If Me.dataCheck(_editIndex) Then

            Dim ans As DialogResult = MessageBox.Show(_langUty.GetString("D0025M0000"), Application.ProductName, MessageBoxButtons.YesNo)
            If ans = DialogResult.No Then
                e.Cancel = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Needs a selected tab; the template index comes from the Tag set in the constructor.
    ''' </summary>
    Private Function GetIndex() As GlobalModule.TextTempIndex
        Return CInt(_tempTab.SelectedTab.Tag)
    End Function

    Private Sub TempTab_Select(sender As Object, e As EventArgs) Handles _tempTab.SelectedIndexChanged

        _editIndex = CType(GetIndex(), GlobalModule.TextTempIndex)

        Initial(_editIndex)

    End Sub

    ''' <summary>
    ''' The font is stored as the label's 9-point font, with the height kept separately as a Single.
    ''' </summary>
    Private Sub SaveTemp(idx As GlobalModule.TextTempIndex)

        _returnInfos.Item(idx).Caption = _editTextBox.Text
        _returnInfos.Item(idx).UseFont = _fontNameLabel.Font
        _returnInfos.Item(idx).FontHeight = CSng(_fontHeightNum.Value)
        _returnInfos.Item(idx).ForeColor = _colorLabel.ForeColor
        _returnInfos.Item(idx).BackColor = _colorLabel.BackColor

        ' Comparing True against each Checked picks the first checked radio. If none is checked,
        ' TextAlign keeps its old value.
        Dim doSwitch = True
        If doSwitch = _alignLeftRadio.Checked Then
            _returnInfos.Item(idx).TextAlign = Belnedex.DrawingObjects.SdoTextHAlignTypes.左揃え
        ElseIf doSwitch = _alignCenterRadio.Checked Then
            _returnInfos.Item(idx).TextAlign = Belnedex.DrawingObjects.SdoTextHAlignTypes.中央揃え
        ElseIf doSwitch = _alignRightRadio.Checked Then
            _returnInfos.Item(idx).TextAlign = Belnedex.DrawingObjects.SdoTextHAlignTypes.右揃え
        End If

        _returnInfos.Item(idx).ViewFrame = _viewFrameCheck.Checked

    End Sub

    ''' <summary>
    ''' This is the only path that updates the working copy. OK merely closes, so unsaved edits
    ''' still raise the discard prompt.
    ''' </summary>
    Private Sub _saveBtn_Click(sender As Object, e As EventArgs) Handles _saveBtn.Click

        SaveTemp(GetIndex())

    End Sub

    ''' <summary>
    ''' Returns True at the first difference between the editors and the stored entry. Font size is
    ''' not compared, only name and style.
    ''' </summary>
    Private Function dataCheck(idx As GlobalModule.TextTempIndex) As Boolean

        Dim ent As TextTempInfo = _returnInfos.Item(idx)

        '    編集前と編集後を比較

        If _editTextBox.Text <> ent.Caption Then
            Return True
        End If

        If _fontNameLabel.Font.Name <> ent.UseFont.Name OrElse _fontNameLabel.Font.Style <> ent.UseFont.Style Then
            Return True
        End If

        If CSng(_fontHeightNum.Value) <> ent.FontHeight Then
            Return True
        End If

        If _colorLabel.ForeColor <> ent.ForeColor Then
            Return True
        End If

        If _colorLabel.BackColor <> ent.BackColor Then
            Return True
        End If

        Dim doSwitch = True
        ' If no radio is checked, alignment is not compared.
        If doSwitch = _alignLeftRadio.Checked Then
            If ent.TextAlign <> Belnedex.DrawingObjects.SdoTextHAlignTypes.左揃え Then
                Return True
            End If
        ElseIf doSwitch = _alignCenterRadio.Checked Then
            If ent.TextAlign <> Belnedex.DrawingObjects.SdoTextHAlignTypes.中央揃え Then
                Return True
            End If
        ElseIf doSwitch = _alignRightRadio.Checked Then
            If ent.TextAlign <> Belnedex.DrawingObjects.SdoTextHAlignTypes.右揃え Then
                Return True
            End If
        End If

        If _viewFrameCheck.Checked <> ent.ViewFrame Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Checks the selected tab's entry whether the dialog closes by OK, Cancel or the window's
    ''' close box. Answering No keeps the dialog open.
    ''' </summary>
    Private Sub me_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        If Me.dataCheck(GetIndex) Then

            Dim ans As DialogResult = MessageBox.Show(_langUty.GetString("D0025M0000"), Application.ProductName, MessageBoxButtons.YesNo)
            If ans = DialogResult.No Then
                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only refills the text box with the built-in text for the current Note template. The stored
    ''' entry changes only after saving, and the font, colour, alignment and frame settings stay as
    ''' they are.
    ''' </summary>
    Private Sub _resetToDefaultButton_Click(sender As Object, e As EventArgs) Handles _resetToDefaultButton.Click

        Select Case _editIndex
            Case GlobalModule.TextTempIndex.Note1
                _editTextBox.Text = "■TCC-LINK.u(新通信)" + vbNewLine +
                               "MVVSなど、2芯シールド線(無極性)" + vbNewLine +
                               "Uhライン(ラインあたり)" + vbNewLine +
                               "　　1,000m以下0.75～1.25mm2、2,000m以下2.0mm2" + vbNewLine +
                               "Uv+Ucライン(系統あたり)" + vbNewLine +
                               "　　500m以下0.75～2.0mm2、1,000m以下0.75～1.25mm2" + vbNewLine +
                               "■TCC-LINK(旧通信)" + vbNewLine +
                               "MVVS、2芯シールド線(無極性)" + vbNewLine +
                               "U3/U4+U1/U2+U5/U6ライン(ラインあたり)" + vbNewLine +
                               "　　1,000m以下1.25mm2、2,000m以下2.0mm2" + vbNewLine +
                               "■TCC-LINK.u(新通信)とTCC-LINK(旧通信)混在" + vbNewLine +
                               "MVVS、2芯シールド線(無極性)" + vbNewLine +
                               "　　新通信対応空調機はTCC-LINKu(新通信)に準じます" + vbNewLine +
                               "　　旧通信対応空調機はTCC-LINK(旧通信)に準じます" + vbNewLine +
                               "■リモコン線(新旧通信共通)" + vbNewLine +
                               "VCTFなど、2芯(無極性)" + vbNewLine +
                               "　　1リモコン時500m以下、2リモコン時300m以下0.5～2.0mm2" + vbNewLine +
                               "■RS485通信" + vbNewLine +
                               "MVVSなど、 2芯シールド線(有極性)" + vbNewLine +
                               "　　500m以下1.25mm2" + vbNewLine +
                               "■電力パルス入力信号" + vbNewLine +
                               "2芯ケーブル、100m以下0.5mm2" + vbNewLine +
                               "■デジタル入出力信号" + vbNewLine +
                               "2芯ケーブル、100m以下0.5mm2(端子台コモン渡りはしないでください)" + vbNewLine +
                               "■LAN" + vbNewLine +
                               "カテゴリ5以上、100m以下"

            Case GlobalModule.TextTempIndex.Note2
                _editTextBox.Text = "・信号線は誤作動(ノイズ)防止のため動力線と並走しないでください" + vbNewLine +
                               "・空調用電源線とは50mm以上、その他動力線とは300mm以上の離隔を設けてください" + vbNewLine +
                               "・通信線は多芯ケーブルで配線しないでください"

            Case GlobalModule.TextTempIndex.Note3
                _editTextBox.Text = "・ビル用マルチ(M)UPシリーズの集中管理配線は室外機渡りとなります" + vbNewLine +
                               "・既設集中管理線を再利用する場合、配線ルートによっては通信できないため一部やり替えが必要です" + vbNewLine +
                               "・コントローラーは壁埋込せず盤もしくはボックス(現地手配)に取付してください" + vbNewLine +
                               "・BMS-CTコントローラーにはAC100Vアース付きコンセント電源が必要です" + vbNewLine +
                               "・省エネシーマスにはAC200V電源が必要です" + vbNewLine +
                               "・集中コントローラーにはAC100V電源が必要です" + vbNewLine +
                               "・各インターフェースは設定が必要なため点検できる場所に設置してください" + vbNewLine +
                               "・各インターフェースにはAC200V電源が必要です" + vbNewLine +
                               "・ビル用マルチの連結機種は最も馬力の大きい室外機を親機とし室内機と接続してください" + vbNewLine +
                               "・集中管理線はビル用マルチの場合室外機渡り、パッケージの場合(MAPを除く)は室内機渡りです" + vbNewLine +
                               "・パッケージ(MAPを除く)はリモコングループ室内親機にTCC-LINKアダプタを現地取付して下さい" + vbNewLine +
                               "・店舗・オフィス用エアコンの同時ツイン以上は室内機親子間渡りは2芯となります"
        End Select


    End Sub

    ''' <summary>
    ''' ReturnInfo carries only what was saved; the closing handler may still ask about unsaved
    ''' edits.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles _okButton.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles _cancelButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Previews the alignment in the text box. The alignment is chosen by which radio raised the
    ''' event, compared in the same True-against-condition style as SaveTemp.
    ''' </summary>
    Private Sub _alignRadio_CheckedChanged(sender As Object, e As EventArgs) Handles _alignLeftRadio.CheckedChanged, _alignCenterRadio.CheckedChanged, _alignRightRadio.CheckedChanged
        Dim rb As RadioButton = CType(sender, RadioButton)

        Dim doSwitch = True
        If doSwitch = (rb Is _alignLeftRadio) Then
            _editTextBox.TextAlign = HorizontalAlignment.Left
        ElseIf doSwitch = (rb Is _alignCenterRadio) Then
            _editTextBox.TextAlign = HorizontalAlignment.Center
        ElseIf doSwitch = (rb Is _alignRightRadio) Then
            _editTextBox.TextAlign = HorizontalAlignment.Right
        End If

    End Sub

End Class
