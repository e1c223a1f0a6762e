' Lets the user edit, for each tubing system, four load weights for EER and four for COP, checks
' that each set of four sums to exactly 1, and shows a weighted ESEER and SCOP built from the
' system's outdoor unit ratings. When the dialog opens, the tubing systems are copied into
' _tsList. The text boxes show only the selected tab's system, and their contents are copied back
' into _tsList for that system, or for every system, on tab change, on apply-all and on close.
' Closing is held back while any system's sums are off, unless the user accepts defaults for those
' systems. ReflectionInputData writes _tsList back onto the document's tubing systems; nothing
' reaches them before it is called.
Imports MultiLanguageUtility

Public Class EseerScopDialog
    Inherits VALVIRIO.SystemDrawing.Model.DialogBaseBase

    ''' <summary>
    ''' Source of the active document whose tubing systems become tabs and _tsList entries.
    ''' </summary>
    Dim _root As IDialogArgs
    ''' <summary>
    ''' Position of the shown system among the listed systems, counted after the skipped names are
    ''' left out; InitializeTab rebuilds the tabs around it.
    ''' </summary>
    Dim _selectIndex As Integer = 0
    ''' <summary>
    ''' Name of the system whose values the text boxes hold. During SelectedTabChanged it still
    ''' names the tab being left, so subApplySystem saves the edits into that system and not into
    ''' the new one.
    ''' </summary>
    Private _beforeTabName As String = String.Empty


    Const _copA As Decimal = 0.02D
    Const _copB As Decimal = 0.617D
    Const _copC As Decimal = 0.238D
    Const _copD As Decimal = 0.125D


    ''' <summary>
    ''' Per-system working copy. A to D pair with the 100/75/50/25 text boxes, Fou supplies the
    ''' ratings they weight, and the two flags record whether each set of four weights fails to sum
    ''' to 1. Being a structure, an entry must be read out, changed and stored back into _tsList to
    ''' keep a change.
    ''' </summary>
    Private Structure ESEER_SCOP_DATA
        Dim tsName As String
        Dim eerA As Decimal
        Dim eerB As Decimal
        Dim eerC As Decimal
        Dim eerD As Decimal
        Dim copA As Decimal
        Dim copB As Decimal
        Dim copC As Decimal
        Dim copD As Decimal
        Dim Fou As FixedOutdoorUnit
        Dim eerSumErr As Boolean
        Dim copSumErr As Boolean
        Dim tsSecondRegionKey As GlobalModule.SecondRegionKeys
        Dim tsSystemType As Boolean
    End Structure


    'TSごとに計算したESEER/SCOPの値を保持する
    Private _tsList As Dictionary(Of String, ESEER_SCOP_DATA)

    '数値をStringに変換するときのFormat指定
    Const _numForm As String = "#0.00"

    ''' <summary>
    ''' Confirmation text shown before the displayed weights are copied to every system.
    ''' </summary>
    Private ReadOnly _dialogMessage As String = getString("D0071F0008")

    ''' <summary>
    ''' Order matters: _tsList must exist before SelectDataView reads it, and the tooltip text must
    ''' be set before SelectDataView fills the boxes and raises TextChanged. _beforeTabName is set
    ''' last, so the first save targets the first listed system.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs)

        InitializeComponent()
        _root = root

        initializeWindow(Me)

        Dim name As String = getString("D0037F0029")
        Me.Text = name

        _errTipTxt = getString("D0071F0000")
        _errMsgStr1 = getString("D0071F0002")

        _selectIndex = 0


        Call InitializeTab()
        DataLoad()

        '画面反映
        SelectDataView()

        _beforeTabName = C1DockingTab.SelectedTab.Text
    End Sub

    ''' <summary>
    ''' Rebuilds the tab strip so the reused page C1DockingTabPage1 sits at _selectIndex and every
    ''' other listed system gets a new page. The handler is detached so the removals, inserts and
    ''' index change below do not re-enter C1DockingTab_SelectedTabChanged.
    ''' </summary>
    Private Sub InitializeTab()
        Dim i As Integer = -1

        'SelectedTabChangedイベントを止める
        RemoveHandler C1DockingTab.SelectedTabChanged, AddressOf C1DockingTab_SelectedTabChanged


        ' Walks backwards so each RemoveAt does not shift the pages still to be visited.
        For j As Integer = C1DockingTab.TabPages.Count - 1 To 0 Step -1
            If Not C1DockingTabPage1.Equals(C1DockingTab.TabPages(j)) Then
                C1DockingTab.TabPages.RemoveAt(j)
            End If
        Next

        For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
            Select Case ts.Text
                ' These names get no tab and no _tsList entry; the same list is used in DataLoad
                ' so tab positions and entries line up.
                Case "Central Controls", "Ventilators", "ERV", "3D View"
                Case Else
                    i += 1
                    Dim tabPage As C1.Win.C1Command.C1DockingTabPage
                    ' Example with three systems and _selectIndex 1: the new page for system 0 is
                    ' inserted at 0, the reused page lands at index 1 for system 1, and the new
                    ' page for system 2 is inserted at 2.
                    If Me._selectIndex.Equals(i) Then
                        'ThermoSectionテキストの設定を行う
                        tabPage = C1DockingTabPage1
                        tabPage.Text = ts.Text
                    Else
                        tabPage = New C1.Win.C1Command.C1DockingTabPage
                        tabPage.Text = ts.Text
                        Me.C1DockingTab.TabPages.Insert(i, tabPage)
                    End If
            End Select
        Next
        Me.C1DockingTab.SelectedIndex = _selectIndex
        C1DockingTab.ScrollToSelectedTab()

        'SelectedTabChangedイベントハンドラを再設定
        AddHandler C1DockingTab.SelectedTabChanged, AddressOf C1DockingTab_SelectedTabChanged
    End Sub

    ''' <summary>
    ''' Copies weights and the rated outdoor unit of each listed system into a fresh _tsList keyed
    ''' by system name.
    ''' </summary>
    Private Sub DataLoad()

        _tsList = New Dictionary(Of String, ESEER_SCOP_DATA)

        For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems
            Select Case ts.Text
                Case "Central Controls", "Ventilators", "ERV", "3D View"
                Case Else
                    Dim eerdata As New ESEER_SCOP_DATA

                    eerdata.tsName = ts.Text

                    eerdata.eerA = ts.EER_A
                    eerdata.eerB = ts.EER_B
                    eerdata.eerC = ts.EER_C
                    eerdata.eerD = ts.EER_D


                    eerdata.copA = ts.COP_A
                    eerdata.copB = ts.COP_B
                    eerdata.copC = ts.COP_C
                    eerdata.copD = ts.COP_D


                    If ts.OutdoorUnits.Count > 0 Then
                        ' The typical master unit is the default, and SetOutdoorUnit overrides it.
                        ' With no outdoor units, Fou stays Nothing, even if SetOutdoorUnit is set.
                        eerdata.Fou = ts.OutdoorUnits.Typical.Master
                        If Not ts.SetOutdoorUnit Is Nothing Then eerdata.Fou = ts.SetOutdoorUnit
                    End If
                    ' The flags start clear whatever the stored sums are; the TextChanged handlers
                    ' set them once SelectDataView puts a system's weights in the boxes.
                    eerdata.eerSumErr = False
                    eerdata.copSumErr = False
                    ' Dictionary.Add throws on a repeated key, so two listed systems with the same
                    ' name stop the load.
                    _tsList.Add(ts.Text, eerdata)

            End Select
        Next
    End Sub

    ''' <summary>
    ''' Shows the selected system's unit ratings and weights, then recalculates ESEER/SCOP directly,
    ''' without checking the sum flags. With no outdoor unit, the rating labels are blanked and the
    ''' result labels are cleared by the recalculation.
    ''' </summary>
    Private Sub SelectDataView()
        For Each eer As ESEER_SCOP_DATA In _tsList.Values
            If eer.tsName = C1DockingTab.SelectedTab.Text Then
                If Not eer.Fou Is Nothing Then
                    ' "#0.00" rounds to two places and keeps at least one integer digit, so 3.456
                    ' shows as "3.46" and 0.5 as "0.50".
                    _eer100Label.Text = eer.Fou.EER1.ToString(_numForm)
                    _eer75Label.Text = eer.Fou.EER2.ToString(_numForm)
                    _eer50Label.Text = eer.Fou.EER3.ToString(_numForm)
                    _eer25Label.Text = eer.Fou.EER4.ToString(_numForm)
                    _cop100Label.Text = eer.Fou.COP1.ToString(_numForm)
                    _cop75Label.Text = eer.Fou.COP2.ToString(_numForm)
                    _cop50Label.Text = eer.Fou.COP3.ToString(_numForm)
                    _cop25Label.Text = eer.Fou.COP4.ToString(_numForm)
                Else
                    _eer100Label.Text = ""
                    _eer75Label.Text = ""
                    _eer50Label.Text = ""
                    _eer25Label.Text = ""
                    _cop100Label.Text = ""
                    _cop75Label.Text = ""
                    _cop50Label.Text = ""
                    _cop25Label.Text = ""
                End If

                '計算用の数値
                _eer100TextBox.Text = eer.eerA.ToString
                ' Each assignment raises the TextChanged handler, which re-sums all four boxes.
                ' After the fourth assignment, the selected system's flag and the buttons reflect
                ' the newly loaded weights, even if the earlier partial sums failed.
                _eer75TextBox.Text = eer.eerB.ToString
                _eer50TextBox.Text = eer.eerC.ToString
                _eer25TextBox.Text = eer.eerD.ToString

                '計算用の数値
                _cop100TextBox.Text = eer.copA.ToString
                _cop75TextBox.Text = eer.copB.ToString
                _cop50TextBox.Text = eer.copC.ToString
                _cop25TextBox.Text = eer.copD.ToString
                Exit For
            End If
        Next
        '再計算
        _recalculatButton_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The tab has already changed when this runs. The index is updated, the boxes are saved into
    ''' the system being left (_beforeTabName), the tabs are rebuilt, the new system is loaded, and
    ''' only then does _beforeTabName move on; updating it earlier would save the edits into the
    ''' wrong system.
    ''' </summary>
    Private Sub C1DockingTab_SelectedTabChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        '前回と違う値を選択されたらTSの算出データを更新する

        '現在表示している値を予備領域に格納
        If Not Me._selectIndex.Equals(Me.C1DockingTab.SelectedIndex) Then
            Me._selectIndex = Me.C1DockingTab.SelectedIndex

            ' False limits the save to the system named by _beforeTabName.
            subApplySystem(False)

            InitializeTab()
            SelectDataView()

            _beforeTabName = Me.C1DockingTab.SelectedTab.Text
        End If
    End Sub

    Private Sub TextBox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _eer100TextBox.Enter, _eer75TextBox.Enter, _eer50TextBox.Enter, _eer25TextBox.Enter, _cop100TextBox.Enter, _cop75TextBox.Enter, _cop50TextBox.Enter, _cop25TextBox.Enter

        '現在の値を予備領域に格納
        Dim target As TextBox = CType(sender, TextBox)
        ' Remembers the text on entry, so TextBox_Leave can restore it when the new text does not
        ' even begin with a number.
        target.Tag = target.Text

    End Sub

    ''' <summary>
    ''' Rechecks the four EER weights whenever any of them changes, and flags the selected system
    ''' when they do not total exactly 1.
    ''' </summary>
    Private Sub EERTextChanged(ByVal sneder As Object, ByVal e As System.EventArgs) Handles _eer100TextBox.TextChanged, _eer75TextBox.TextChanged, _eer50TextBox.TextChanged, _eer25TextBox.TextChanged

        Dim a1 As Decimal = 0.0
        Dim a2 As Decimal = 0.0
        Dim a3 As Decimal = 0.0
        Dim a4 As Decimal = 0.0

        ' TryParse yields 0 on failure, so an empty or non-numeric box counts as 0 in the sum.
        Decimal.TryParse(_eer100TextBox.Text, a1)
        Decimal.TryParse(_eer75TextBox.Text, a2)
        Decimal.TryParse(_eer50TextBox.Text, a3)
        Decimal.TryParse(_eer25TextBox.Text, a4)

        ' Decimal addition is exact, so 0.03 + 0.33 + 0.41 + 0.23 passes, while 0.33 + 0.33 + 0.33
        ' + 0 sums to 0.99 and fails.
        If a1 + a2 + a3 + a4 = 1 Then
            _eerErrorPicture.Hide()
            SetErrorState(True, False)
        Else
            ' "$1" in the tooltip text is replaced by the actual sum, for example "0.99".
            _sumErorToolTip.SetToolTip(_eerErrorPicture, _errTipTxt.Replace("$1", (a1 + a2 + a3 + a4).ToString))
            _eerErrorPicture.Show()
            SetErrorState(True, True)

        End If

    End Sub


    ''' <summary>
    ''' Same check as EERTextChanged, applied to the four COP weights and their own error picture
    ''' and flag.
    ''' </summary>
    Private Sub COPTextChanged(ByVal sneder As Object, ByVal e As System.EventArgs) Handles _cop100TextBox.TextChanged, _cop75TextBox.TextChanged, _cop50TextBox.TextChanged, _cop25TextBox.TextChanged
        Dim a1 As Decimal = 0.0
        Dim a2 As Decimal = 0.0
        Dim a3 As Decimal = 0.0
        Dim a4 As Decimal = 0.0

        Decimal.TryParse(_cop100TextBox.Text, a1)
        Decimal.TryParse(_cop75TextBox.Text, a2)
        Decimal.TryParse(_cop50TextBox.Text, a3)
        Decimal.TryParse(_cop25TextBox.Text, a4)

        If a1 + a2 + a3 + a4 = 1 Then
            _copErrorPicture.Hide()
            SetErrorState(False, False)
        Else
            _sumErorToolTip.SetToolTip(_copErrorPicture, _errTipTxt.Replace("$1", (a1 + a2 + a3 + a4).ToString))
            _copErrorPicture.Show()
            SetErrorState(False, True)
        End If
    End Sub

    ''' <summary>
    ''' Both texts carry a "$1" placeholder: the tooltip gets the failing sum, and the close-time
    ''' message gets the quoted names of the failing systems.
    ''' </summary>
    Private _errTipTxt As String = ""
    Private _errMsgStr1 As String = ""

    ''' <summary>
    ''' Records one sum flag for the selected system and enables recalculation and apply-all only
    ''' when both of its flags are clear. When the selected tab has no entry, both buttons are
    ''' enabled.
    ''' </summary>
    Private Sub SetErrorState(ByVal isEER As Boolean, ByVal value As Boolean)
        Dim enable As Boolean = True
        If _tsList.ContainsKey(C1DockingTab.SelectedTab.Text) Then


            Dim eerdata As ESEER_SCOP_DATA = _tsList(C1DockingTab.SelectedTab.Text)
            If isEER Then
                eerdata.eerSumErr = value
                ' The other flag comes from the stored entry, so an EER error keeps the buttons
                ' disabled even while the COP weights change, and the reverse.
                enable = Not (value Or eerdata.copSumErr)
            Else
                eerdata.copSumErr = value
                enable = Not (value Or eerdata.eerSumErr)
            End If
            ' Writes the modified copy back; without this, the flag change would be lost because
            ' the structure was copied out.
            _tsList(C1DockingTab.SelectedTab.Text) = eerdata
        End If

        '再計算不許可
        _recalculatButton.Enabled = enable

        '全システム反映不許可
        _applyAllSystemsButton.Enabled = enable

    End Sub

    ''' <summary>
    ''' Runs on Validating and keeps the longest leading part of the text that parses as a decimal,
    ''' so "0.25abc" becomes "0.25".
    ''' </summary>
    Private Sub TextBox_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _eer100TextBox.Validating, _eer75TextBox.Validating, _eer50TextBox.Validating, _eer25TextBox.Validating, _cop100TextBox.Validating, _cop75TextBox.Validating, _cop50TextBox.Validating, _cop25TextBox.Validating
        Dim target As TextBox = CType(sender, TextBox)

        Dim work As String = String.Empty
        Dim value As String = String.Empty
        ' If the first character alone does not parse, as with "abc", the text saved on Enter is
        ' restored instead; an empty box skips the loop and becomes "0".
        For i As Integer = 0 To target.Text.Length - 1
            work &= (target.Text.Substring(i, 1))
            Try
                Decimal.Parse(work)
                value = work
            Catch ex As Exception
                '初期文字の時の為の処理
                If i = 0 Then value = target.Tag
                Exit For
            End Try
        Next
        Dim scopDec As Decimal = 0.0
        ' The value is normalised through Decimal, so the box always ends up holding text that
        ' Decimal.Parse accepts.
        Decimal.TryParse(value, scopDec)
        target.Text = scopDec.ToString
    End Sub

    ''' <summary>
    ''' ESEER and SCOP are the rated values at 100/75/50/25 percent load, each multiplied by its
    ''' weight and summed; Decimal.Parse assumes the boxes hold numbers, as TextBox_Leave leaves
    ''' them.
    ''' </summary>
    Private Sub _recalculatButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _recalculatButton.Click
        If _tsList.ContainsKey(C1DockingTab.SelectedTab.Text) Then
            Dim data As ESEER_SCOP_DATA = _tsList(C1DockingTab.SelectedTab.Text)

            Dim eer As Decimal
            Dim cop As Decimal

            If data.Fou Is Nothing Then
                _eseerLabel.Text = String.Empty
                _scopLabel.Text = String.Empty
                Exit Sub
            End If


            ' Example: EER ratings 3, 4, 5 and 6 with weights 0.03, 0.33, 0.41 and 0.23 give 0.09
            ' + 1.32 + 2.05 + 1.38 = 4.84.
            eer = data.Fou.EER1 * Decimal.Parse(_eer100TextBox.Text)
            eer += data.Fou.EER2 * Decimal.Parse(_eer75TextBox.Text)
            eer += data.Fou.EER3 * Decimal.Parse(_eer50TextBox.Text)
            eer += data.Fou.EER4 * Decimal.Parse(_eer25TextBox.Text)

            _eseerLabel.Text = eer.ToString(_numForm)

            cop = data.Fou.COP1 * Decimal.Parse(_cop100TextBox.Text)
            cop += data.Fou.COP2 * Decimal.Parse(_cop75TextBox.Text)
            cop += data.Fou.COP3 * Decimal.Parse(_cop50TextBox.Text)
            cop += data.Fou.COP4 * Decimal.Parse(_cop25TextBox.Text)

            _scopLabel.Text = cop.ToString(_numForm)

        End If
    End Sub

    ''' <summary>
    ''' Puts the default weights into the boxes; this changes only the shown values until they are
    ''' saved into _tsList by a tab change, apply-all or close.
    ''' </summary>
    Private Sub _defaultValuesButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _defaultValuesButton.Click

        _eer100TextBox.Text = FixedDatas.DefaultValues(DefaultValueKeys.AppliedEER_A).Value
        _eer75TextBox.Text = FixedDatas.DefaultValues(DefaultValueKeys.AppliedEER_B).Value
        _eer50TextBox.Text = FixedDatas.DefaultValues(DefaultValueKeys.AppliedEER_C).Value
        _eer25TextBox.Text = FixedDatas.DefaultValues(DefaultValueKeys.AppliedEER_D).Value

        _cop100TextBox.Text = FixedDatas.DefaultValues(DefaultValueKeys.AppliedCOP_A).Value
        _cop75TextBox.Text = FixedDatas.DefaultValues(DefaultValueKeys.AppliedCOP_B).Value
        _cop50TextBox.Text = FixedDatas.DefaultValues(DefaultValueKeys.AppliedCOP_C).Value
        _cop25TextBox.Text = FixedDatas.DefaultValues(DefaultValueKeys.AppliedCOP_D).Value

        ' The text assignments above have already rerun the sum checks, so only the results need
        ' recomputing.
        _recalculatButton_Click(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' After confirmation, copies the shown weights and their error flags into every system in
    ''' _tsList.
    ''' </summary>
    Private Sub _applyAllSystemsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _applyAllSystemsButton.Click
        Dim caption As String = getString("D0071F0007")

        If MessageBox.Show(_dialogMessage, _
                           caption, _
                           MessageBoxButtons.OKCancel, _
                           MessageBoxIcon.Question) = DialogResult.OK Then

            subApplySystem(True)

        End If
    End Sub

    Private Sub me_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' FormClosing, not Closing: Mono raises Closing with a plain CancelEventArgs, which this
        ' handler's FormClosingEventArgs cannot take.
        subApplySystem(False)

        ' Collects every system, not only the shown one, whose EER or COP weights fail their sum
        ' check.
        Dim isErr As Boolean = False
        Dim eeses As New List(Of String)
        Dim tss As New List(Of String)


        For Each eer As ESEER_SCOP_DATA In _tsList.Values

            If eer.eerSumErr OrElse eer.copSumErr Then
                isErr = True
                ' The names are quoted and joined with " , ", so systems A and B give "A" , "B" in
                ' the message.
                eeses.Add("""" & eer.tsName & """")
                tss.Add(eer.tsName)
            End If
        Next

        If isErr Then
            Dim frm As New EerCopErrorDialog
            frm.ErrorMessage = _errMsgStr1.Replace("$1", String.Join(" , ", eeses))

            ' Accepting replaces the failing weights with defaults; any other answer cancels the
            ' close and leaves all edits in place.
            If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                'デフォルト設定に変更する
                For Each ts As String In tss
                    Dim data As ESEER_SCOP_DATA = _tsList(ts)

                    ' Only the set that failed is reset, so a system with a good EER set keeps its
                    ' EER weights.
                    If data.eerSumErr Then
                        data.eerA = FixedDatas.DefaultValues(DefaultValueKeys.AppliedEER_A).Value
                        data.eerB = FixedDatas.DefaultValues(DefaultValueKeys.AppliedEER_B).Value
                        data.eerC = FixedDatas.DefaultValues(DefaultValueKeys.AppliedEER_C).Value
                        data.eerD = FixedDatas.DefaultValues(DefaultValueKeys.AppliedEER_D).Value
                    End If
                    If data.copSumErr Then
                        data.copA = FixedDatas.DefaultValues(DefaultValueKeys.AppliedCOP_A).Value
                        data.copB = FixedDatas.DefaultValues(DefaultValueKeys.AppliedCOP_B).Value
                        data.copC = FixedDatas.DefaultValues(DefaultValueKeys.AppliedCOP_C).Value
                        data.copD = FixedDatas.DefaultValues(DefaultValueKeys.AppliedCOP_D).Value
                    End If
                    ' Stored back because data is a copy of the structure.
                    _tsList(ts) = data

                Next
            Else
                e.Cancel = True
                Return

            End If
        End If

        ' Reached only when no system has a sum error, or after failing systems were reset to
        ' defaults.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    ''' <summary>
    ''' Copies the shown weights into the system named by _beforeTabName, or into every system when
    ''' isAll is True. _beforeTabName must be a key of _tsList. The result goes into a new
    ''' dictionary that replaces _tsList at the end, so the loop never writes into the dictionary it
    ''' is enumerating.
    ''' </summary>
    Private Sub subApplySystem(Optional ByVal isAll As Boolean = True)
        Dim eerList As New Dictionary(Of String, ESEER_SCOP_DATA)

        For Each data As ESEER_SCOP_DATA In _tsList.Values
            'isAllが偽 かつ 対象のTSデータではない場合
            If Not isAll And Not data.tsName = _beforeTabName Then
                '内容を変えない
                eerList.Add(data.tsName, data)
            Else
                ' The shown values pass or fail the sum checks as they do for the shown system, so
                ' each system that takes them takes that system's error flags too.
                data.eerSumErr = _tsList(_beforeTabName).eerSumErr
                data.copSumErr = _tsList(_beforeTabName).copSumErr
                data.eerA = Decimal.Parse(_eer100TextBox.Text)
                data.eerB = Decimal.Parse(_eer75TextBox.Text)
                data.eerC = Decimal.Parse(_eer50TextBox.Text)
                data.eerD = Decimal.Parse(_eer25TextBox.Text)

                data.copA = Decimal.Parse(_cop100TextBox.Text)
                data.copB = Decimal.Parse(_cop75TextBox.Text)
                data.copC = Decimal.Parse(_cop50TextBox.Text)
                data.copD = Decimal.Parse(_cop25TextBox.Text)
                eerList.Add(data.tsName, data)
            End If

        Next

        ' Entries are added in the same order as the old dictionary's values.
        _tsList = eerList
    End Sub

    ''' <summary>
    ''' Writes each _tsList entry's weights onto the tubing system with the same name. A system
    ''' named "3D View" is not skipped here, but it has no entry in _tsList, so the inner loop
    ''' matches nothing.
    ''' </summary>
    Public Sub ReflectionInputData()

        'TSの設定はTubingSystemに設定する
        For Each ts As TubingSystem In _root.ActiveDocument.TubingSystems

            Select Case ts.Text
                Case "Central Controls", "Ventilators", "ERV"
                Case Else
                    '再入力値を反映
                    For Each eer As ESEER_SCOP_DATA In _tsList.Values
                        If ts.Text = eer.tsName Then
                            ts.EER_A = eer.eerA
                            ts.EER_B = eer.eerB
                            ts.EER_C = eer.eerC
                            ts.EER_D = eer.eerD
                            ts.COP_A = eer.copA
                            ts.COP_B = eer.copB
                            ts.COP_C = eer.copC
                            ts.COP_D = eer.copD
                            Exit For
                        End If
                    Next

            End Select
        Next
    End Sub


    ''' <summary>
    ''' Sets the localised captions and texts. With target False, Label21 is brought to the front
    ''' and shown, and the recalculate, default and apply-all buttons are disabled; with True,
    ''' Label21 is hidden and the buttons are enabled.
    ''' </summary>
    Private Sub setDisplayInfo(ByVal target As Boolean)

        Label1.Text = getString("D0071F0011")
        Label19.Text = getString("D0071F0012")
        Label24.Text = getString("D0071F0013")
        GroupBox2.Text = getString("D0071F0010")

        Label3.Text = getString("D0037F0017")
        Label4.Text = getString("D0037F0018")
        Label5.Text = getString("D0037F0019")
        Label6.Text = getString("D0037F0020")

        Me.Text = getString("D0071F0009")
        _errTipTxt = getString("D0071F0000")
        _errMsgStr1 = getString("D0071F0002")

        If target = False Then
            Label21.BringToFront()
        End If
        Label21.Visible = Not target

        _recalculatButton.Enabled = target
        _defaultValuesButton.Enabled = target
        _applyAllSystemsButton.Enabled = target

    End Sub

End Class
