' Manages the accessory parts of the outdoor unit property dialog. It has a read-only grid of
' imported option counts, plus tabbed slot combo boxes: one page for the head unit and four
' numbered unit pages, each with five slots. makeOptionDict must run before the tab and slot
' methods, because they find pages and combos by position in _optTabPageDic. InithalAccTabs shows
' or hides pages for the chosen unit, RefreshAccCombos rebuilds slot lists, loadSlotOption fills
' them from _tubingSystemCopy, and SaveSlotOption writes them back to a TubingSystem. The shared
' _slotLoading flag keeps selection changes made by code from re-entering slotCombo_Select, and
' RollbackInputData restores values from the same copy.
Partial Public Class OutdoorUnitProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Sets up the three fixed columns as read-only and unsortable, with Custom merging so that
    ''' only the ranges added by RefreshAccGrid are merged, then fills the grid once.
    ''' </summary>
    Private Sub InitializeAccGrid()
        HighDpiInitialize.InitFlexGrid(_accGrid)
        Call GlobalModule.SetC1FlexGridEllipsisCharacter(_accGrid)

        _accGrid.Cols(0).Caption = Me.getString("D0001F1138")
        _accGrid.Cols(1).Caption = Me.getString("D0001F1139")
        _accGrid.Cols(2).Caption = Me.getString("D0001F1140")
        _accGrid.Cols(0).AllowEditing = False
        _accGrid.Cols(1).AllowEditing = False
        _accGrid.Cols(2).AllowEditing = False
        _accGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        '2013.07.04 add no.2-(3)-4 Txt.ノンソートにする
        _accGrid.Cols(0).AllowSorting = False
        _accGrid.Cols(1).AllowSorting = False
        _accGrid.Cols(2).AllowSorting = False
        '2013.07.04 add and
        _accGrid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None

        RefreshAccGrid()
    End Sub

    Private Sub RefreshAccGrid()

        ' Rebuilds from scratch: merged ranges are dropped and the grid is cut back to its single
        ' header row, so repeated calls don't stack rows.
        _accGrid.MergedRanges.Clear()
        Dim rowAdd As Integer = 0
        ' mergeRowTop tracks the first data row of the current option set; row 0 is the header.
        Dim mergeRowTop As Integer = 1
        _accGrid.Rows.Count = rowAdd + 1

        ' Each entry pairs an option set with a map from option key to imported count; one set
        ' becomes a block of consecutive rows.
        For Each setOption In _importOU.Options
            Dim fou_op2 As FixedOutdoorUnit_Option2 = setOption.Key
            Dim mergeRowCnt As Integer = 0
            '拡張OP単位での表示順に変更
            Dim index As Integer() = New Integer(fou_op2.SetItemCount) {}
            Dim follist = New FixedOutdoorUnit_Option(fou_op2.SetItemCount) {}
            For j As Integer = 0 To fou_op2.SetItemCount - 1
                index(j) = j
                follist(j) = FixedDatas.OutdoorUnit_Options(fou_op2.ItemKey(j))
            Next
            ' Exchange sort by Order: for each j the inner loop swaps any later item with a
            ' smaller Order into slot j, so slot j ends with the minimum. Example: Orders 3,1,2
            ' become 2,1,3 at k=2 and 1,2,3 at k=1. index is swapped alongside so ItemKey can
            ' still be looked up.
            For j As Integer = 0 To fou_op2.SetItemCount - 2
                For k As Integer = fou_op2.SetItemCount - 1 To j + 1 Step -1
                    If follist(j).Order > follist(k).Order Then
                        Dim bufInt As Integer = index(j)
                        index(j) = index(k)
                        index(k) = bufInt
                        Dim bufFol As FixedOutdoorUnit_Option = follist(j)
                        follist(j) = follist(k)
                        follist(k) = bufFol
                    End If
                Next
            Next
            For j As Integer = 0 To fou_op2.SetItemCount - 1
                Dim iFol As Integer = index(j)
                ' iFol is the item's original position in the set, so the key and the count are
                ' read for the right item while walking in sorted order.
                Dim fouKey As Integer = fou_op2.ItemKey(iFol)
                Dim fou_op1 As FixedOutdoorUnit_Option = FixedDatas.OutdoorUnit_Options(fouKey)
                Dim Count As Integer = setOption.Value(fouKey)

                '値が設定されている場合は表示
                If (fou_op1 IsNot Nothing AndAlso fou_op1.HideFlag = False) OrElse Count > 0 Then
                    rowAdd += 1
                    _accGrid.Rows.Count += 1
                    _accGrid(rowAdd, 0) = fou_op1.Name
                    _accGrid(rowAdd, 1) = fou_op1.ModelNumber
                    _accGrid(rowAdd, 2) = Count
                    mergeRowCnt += 1
                End If

            Next
            ' Column 0 of the block's rows is merged into one left-centred cell. Example: a block
            ' starting at row 1 with 3 shown rows merges rows 1 to 3, and the next block starts at
            ' row 4. The merged text is taken from the block's last row.
            If mergeRowCnt >= 2 Then '2個以上あるならマージ
                Dim cellRange As C1.Win.C1FlexGrid.CellRange = _accGrid.GetCellRange(mergeRowTop, 0, mergeRowTop + (mergeRowCnt - 1), 0)
                cellRange.Data = _accGrid(rowAdd, 0).ToString()
                cellRange.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
                _accGrid.MergedRanges.Add(cellRange)
            End If
            ' Advanced even for blocks of 0 or 1 rows, so it always equals rowAdd + 1 when the
            ' next set starts.
            mergeRowTop += mergeRowCnt
        Next
    End Sub

    ''' <summary>
    ''' Sets tab captions and builds _optTabPageDic: the head page first, then unit pages 1 to 4,
    ''' each with its five slot combos in slot order. Other methods read Keys(i) and list item i, so
    ''' page position i pairs with the ith outdoor unit and list position with the slot number
    ''' stored in OptionBords.
    ''' </summary>
    Private Sub makeOptionDict()
        Me._headAccTab.Text = Me.getString("D0021F0005")
        Me._unit1AccTab.Text = Me.getString("D0021F0006") + "1"
        Me._unit2AccTab.Text = Me.getString("D0021F0006") + "2"
        Me._unit3AccTab.Text = Me.getString("D0021F0006") + "3"
        Me._unit4AccTab.Text = Me.getString("D0021F0006") + "4"
        Me._optionAccTab.Text = Me.getString("D0001F1135")
        Me._installTab.Text = Me.getString("D0019F0100")

        Me._optTabPageDic = New Dictionary(Of TabPage, List(Of ComboBox))
        Me._optTabPageDic.Add(Me._headAccTab, New List(Of ComboBox))
        Me._optTabPageDic(Me._headAccTab).Add(Me._hdslot1Combo)
        Me._optTabPageDic(Me._headAccTab).Add(Me._hdslot2Combo)
        Me._optTabPageDic(Me._headAccTab).Add(Me._hdslot3Combo)
        Me._optTabPageDic(Me._headAccTab).Add(Me._hdslot4Combo)
        Me._optTabPageDic(Me._headAccTab).Add(Me._hdslot5Combo)

        Me._optTabPageDic.Add(Me._unit1AccTab, New List(Of ComboBox))
        Me._optTabPageDic(Me._unit1AccTab).Add(Me._unit1Slot1Cmb)
        Me._optTabPageDic(Me._unit1AccTab).Add(Me._unit1Slot2Cmb)
        Me._optTabPageDic(Me._unit1AccTab).Add(Me._unit1Slot3Cmb)
        Me._optTabPageDic(Me._unit1AccTab).Add(Me._unit1Slot4Cmb)
        Me._optTabPageDic(Me._unit1AccTab).Add(Me._unit1Slot5Cmb)

        Me._optTabPageDic.Add(Me._unit2AccTab, New List(Of ComboBox))
        Me._optTabPageDic(Me._unit2AccTab).Add(Me._unit2Slot1Cmb)
        Me._optTabPageDic(Me._unit2AccTab).Add(Me._unit2Slot2Cmb)
        Me._optTabPageDic(Me._unit2AccTab).Add(Me._unit2Slot3Cmb)
        Me._optTabPageDic(Me._unit2AccTab).Add(Me._unit2Slot4Cmb)
        Me._optTabPageDic(Me._unit2AccTab).Add(Me._unit2Slot5Cmb)

        Me._optTabPageDic.Add(Me._unit3AccTab, New List(Of ComboBox))
        Me._optTabPageDic(Me._unit3AccTab).Add(Me._unit3Slot1Cmb)
        Me._optTabPageDic(Me._unit3AccTab).Add(Me._unit3Slot2Cmb)
        Me._optTabPageDic(Me._unit3AccTab).Add(Me._unit3Slot3Cmb)
        Me._optTabPageDic(Me._unit3AccTab).Add(Me._unit3Slot4Cmb)
        Me._optTabPageDic(Me._unit3AccTab).Add(Me._unit3Slot5Cmb)

        Me._optTabPageDic.Add(Me._unit4AccTab, New List(Of ComboBox))
        Me._optTabPageDic(Me._unit4AccTab).Add(Me._unit4Slot1Cmb)
        Me._optTabPageDic(Me._unit4AccTab).Add(Me._unit4Slot2Cmb)
        Me._optTabPageDic(Me._unit4AccTab).Add(Me._unit4Slot3Cmb)
        Me._optTabPageDic(Me._unit4AccTab).Add(Me._unit4Slot4Cmb)
        Me._optTabPageDic(Me._unit4AccTab).Add(Me._unit4Slot5Cmb)

        ' Handlers go to every ComboBox found at any depth under each page, through the recursion
        ' in addHandleComboEvent.
        For Each addCTab In Me._optTabPageDic.Keys
            Me.addHandleComboEvent(addCTab)
        Next
    End Sub

    ''' <summary>
    ''' Walks the control tree depth-first; each ComboBox gets the display formatter and the slot
    ''' selection handler. AddHandler adds again on every call, so this runs once per page, as
    ''' makeOptionDict does.
    ''' </summary>
    Private Sub addHandleComboEvent(ByVal ctrl As Control)
        Dim cb As ComboBox = TryCast(ctrl, ComboBox)
        If cb IsNot Nothing Then
            AddHandler cb.Format, AddressOf Combo_Format
            AddHandler cb.SelectedIndexChanged, AddressOf slotCombo_Select
        End If
        If ctrl.HasChildren Then
            '適当にハンドルを追加する。
            For Each hiCtrl In ctrl.Controls
                Me.addHandleComboEvent(hiCtrl)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shows the unit pages the chosen outdoor unit needs and fills their slot lists. Layout is
    ''' suspended while pages are inserted and removed.
    ''' </summary>
    Private Sub InithalAccTabs(fou As FixedOutdoorUnit)
        Me._optionTabCtrl.SuspendLayout()

        Me._optionTabCtrl.SelectedIndex = 0
        ' For a set, the head page uses SetUnit1 and page i uses SetOutdoorUnits(i + 1); page i is
        ' shown only while i is below SetOutdoorUnits.Count. Example: Count 3 shows pages 1 and 2,
        ' filled from SetOutdoorUnits(2) and (3), and removes pages 3 and 4.
        If fou.SetFlag Then
            Me.RefreshAccCombos(fou.SetUnit1, Me._optTabPageDic.Keys(0))
            For i = 1 To 4
                Dim tp = Me._optTabPageDic.Keys(i)
                If i < fou.SetOutdoorUnits.Count Then
                    If Not Me._optionTabCtrl.TabPages.Contains(tp) Then
                        ' Pages are visited in ascending order, so inserting at index i puts each
                        ' page right after the one before it.
                        Me._optionTabCtrl.TabPages.Insert(i, tp)
                    End If
                    Me.RefreshAccCombos(fou.SetOutdoorUnits(i + 1), tp)
                ElseIf Me._optionTabCtrl.TabPages.Contains(tp) Then
                    Me._optionTabCtrl.TabPages.Remove(tp)
                    ' A removed page has its combos emptied so no old selection remains; if
                    ' SaveSlotOption reaches that page it stores nothing for it.
                    Me.accTabPageComboClear(tp)
                End If
            Next

        Else
            ' A single unit uses its own data on the head page and drops all four unit pages.
            Me.RefreshAccCombos(fou, Me._optTabPageDic.Keys(0))
            For i = 4 To 1 Step -1
                Dim tp = Me._optTabPageDic.Keys(i)
                If Me._optionTabCtrl.TabPages.Contains(tp) Then
                    Me._optionTabCtrl.TabPages.Remove(tp)
                    Me.accTabPageComboClear(tp)
                End If
            Next
        End If

        'Terminalのインデックス
        Dim uniCnt As Integer = fou.SetOutdoorUnits.Count
        ' uniCnt is the unit count used to look up FixedDatas.OutdoorUnit_Options2, with a non-set
        ' unit counting as 1; the option tab is shown only when that lookup is True.
        If fou.SetFlag = False Then
            uniCnt = 1
        End If
        If FixedDatas.OutdoorUnit_Options2(uniCnt) Then
            If Not Me._optionTabCtrl.TabPages.Contains(Me._optionAccTab) Then
                Me._optionTabCtrl.TabPages.Add(Me._optionAccTab)
            End If
        ElseIf Me._optionTabCtrl.TabPages.Contains(Me._optionAccTab) Then
            Me._optionTabCtrl.TabPages.Remove(Me._optionAccTab)
        End If

        '設置タブの表示制御
        If Me._isR32JP Then
            If Not Me._optionTabCtrl.TabPages.Contains(Me._installTab) Then
                Me._optionTabCtrl.TabPages.Add(Me._installTab)
            End If
        ElseIf Me._optionTabCtrl.TabPages.Contains(Me._installTab) Then
            Me._optionTabCtrl.TabPages.Remove(Me._installTab)
        End If

        Me._optionTabCtrl.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Rebuilds the slot lists of page tp. withoutCombo, the combo whose change triggered the call,
    ''' is neither cleared nor repopulated, so its current selection stands.
    ''' </summary>
    Private Sub RefreshAccCombos(ou As FixedOutdoorUnit, tp As TabPage, Optional withoutCombo As ComboBox = Nothing)
        Dim wasSlotLoading As Boolean = Me._slotLoading
        ' Forced True so SelectedIndexChanged raised by Clear, SelectedIndex and SelectedItem
        ' below doesn't re-enter slotCombo_Select; the old value is restored at the end so a
        ' caller that is already loading stays in loading mode.
        Me._slotLoading = True

        Dim hdTab As Boolean = tp Is Me._headAccTab

        '排他選択されたオプション
        Dim lockOptList As New List(Of Integer)
        If withoutCombo IsNot Nothing Then
            Dim op = TryCast(withoutCombo.SelectedItem, FixedOutdoorUnit_Option)
            If op IsNot Nothing Then
                If op.Maxcount = 1 Then
                    lockOptList.Add(op.Key)
                End If
            End If
        End If
        For Each optCmb1 In Me._optTabPageDic(tp)
            If optCmb1 IsNot withoutCombo Then
                Dim op = TryCast(optCmb1.SelectedItem, FixedOutdoorUnit_Option)
                If op IsNot Nothing Then
                    If op.Maxcount = 1 Then
                        lockOptList.Add(op.Key)
                    End If
                End If
            End If
        Next

        Dim cmbSelceFou As FixedOutdoorUnit_Option
        For i = 0 To 4
            Dim optCmb = Me._optTabPageDic(tp)(i)

            If optCmb IsNot withoutCombo Then
                ' The old selection is saved before Items.Clear removes it, then restored only if
                ' the rebuilt list still contains it; otherwise the slot stays on _slotNone at
                ' index 0.
                cmbSelceFou = TryCast(optCmb.SelectedItem, FixedOutdoorUnit_Option)

                optCmb.Items.Clear()
                optCmb.Items.Add(Me._slotNone)

                ' The query is deferred: Any and ToArray each run the filter again over
                ' FixedDatas.OutdoorUnit_Options. The head page uses filterHeadTab and unit pages
                ' use filterUnitTab.
                Dim fitItemSrc = From odOp As FixedOutdoorUnit_Option In FixedDatas.OutdoorUnit_Options
                                 Where If(hdTab, Me.filterHeadTab(odOp, lockOptList), Me.filterUnitTab(odOp, lockOptList)) = True
                                 Order By odOp.Order

                optCmb.SelectedIndex = 0
                If fitItemSrc.Any Then
                    optCmb.Items.AddRange(fitItemSrc.ToArray)
                    If cmbSelceFou IsNot Nothing Then
                        If optCmb.Items.Contains(cmbSelceFou) Then
                            optCmb.SelectedItem = cmbSelceFou
                        End If
                    End If
                End If
                ' A slot with no candidate options is disabled, leaving only the _slotNone entry.
                optCmb.Enabled = fitItemSrc.Any
            End If
        Next
        Me._slotLoading = wasSlotLoading
    End Sub

    ''' <summary>ヘッダユニットのスロットに出すオプション: 非表示でなく、排他選択されていないもの</summary>
    Private Function filterHeadTab(odOp As FixedOutdoorUnit_Option, lockOptList As List(Of Integer)) As Boolean
        Return Not odOp.HideFlag AndAlso Not lockOptList.Contains(odOp.Key)
    End Function

    ''' <summary>ユニットのスロットに出すオプション: ヘッダ専用のものを除く</summary>
    Private Function filterUnitTab(odOp As FixedOutdoorUnit_Option, lockOptList As List(Of Integer)) As Boolean
        Return filterHeadTab(odOp, lockOptList) AndAlso Not odOp.HeaderOnly
    End Function

    ''' <summary>
    ''' Option items show ModelNumber, a space, then Name; items that are not
    ''' FixedOutdoorUnit_Option keep their default text.
    ''' </summary>
    Private Sub Combo_Format(sender As Object, e As System.Windows.Forms.ListControlConvertEventArgs)
        Dim item As FixedOutdoorUnit_Option
        item = TryCast(e.ListItem, FixedOutdoorUnit_Option)
        If item IsNot Nothing Then
            e.Value = item.ModelNumber + " " + item.Name
        End If
    End Sub

    ''' <summary>
    ''' Empties every ComboBox under tp at any depth, which also leaves each one with no selected
    ''' item.
    ''' </summary>
    Private Sub accTabPageComboClear(tp As Control)
        For Each cont As Control In tp.Controls
            Dim cb As ComboBox = TryCast(cont, ComboBox)
            If cb IsNot Nothing Then
                cb.Items.Clear()
            End If
            If cont.HasChildren = True Then
                Me.accTabPageComboClear(cont)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Restores saved slot selections from _tubingSystemCopy, using the large PAC unit list at
    ''' _largePacPos when _isLargePAC is set. Unit i is paired with page i, and pages not currently
    ''' shown are skipped.
    ''' </summary>
    Private Sub loadSlotOption()
        Me._slotLoading = True
        If Me._tubingSystemCopy IsNot Nothing Then
            Dim ounitIndex As Integer = 0
            Dim uList = Me._tubingSystemCopy.OutdoorUnits
            If Me._isLargePAC Then
                uList = Me._tubingSystemCopy.LargePACUnits(Me._largePacPos).Units
            End If
            For Each unit In uList
                Dim tp = Me._optTabPageDic.Keys(ounitIndex)
                If Me._optionTabCtrl.TabPages.Contains(tp) Then
                    For Each bdItem In unit.OptionBords
                        ' OptionBords keys are slot positions 0 to 4 in the page's combo list.
                        ' Values are matched with Items.Contains, so a saved option the filters no
                        ' longer offer is ignored.
                        Dim optCmb = Me._optTabPageDic(tp)(bdItem.Key)
                        If optCmb.Items.Contains(bdItem.Value) Then
                            optCmb.SelectedItem = bdItem.Value
                            ' Passing tp lets slotCombo_Select run despite _slotLoading, so each
                            ' restored choice locks its Maxcount 1 option out of the other slots
                            ' before the next one is applied.
                            Me.slotCombo_Select(optCmb, Nothing, tp)
                        End If
                    Next
                End If
                ounitIndex += 1
            Next
        End If
        ' Set to False outright, not restored, so user changes reach slotCombo_Select from here
        ' on.
        Me._slotLoading = False
    End Sub

    ''' <summary>
    ''' Writes each page's selections into the unit at the same position. Example: with two units,
    ''' the head page goes to unit 0 and unit page 1 to unit 1, then the loop stops.
    ''' </summary>
    Private Sub SaveSlotOption(ts As TubingSystem)
        Dim ounitIndex As Integer = 0
        Dim uList = ts.OutdoorUnits
        If Me._isLargePAC Then
            uList = ts.LargePACUnits(Me._largePacPos).Units
        End If
        For Each dic In Me._optTabPageDic
            Dim cunit = uList.ItemAt(ounitIndex)
            ' Clearing first means a slot set back to none loses its old entry; only slots whose
            ' item casts to FixedOutdoorUnit_Option are added, keyed by slot index.
            cunit.OptionBords.Clear()
            For Each optCmb In dic.Value
                Dim selOp = TryCast(optCmb.SelectedItem, FixedOutdoorUnit_Option)
                If selOp IsNot Nothing Then
                    cunit.OptionBords.Add(dic.Value.IndexOf(optCmb), selOp)
                End If
            Next
            ounitIndex += 1
            ' Stopping at uList.Count keeps pages beyond the unit count from reaching ItemAt.
            If ounitIndex = uList.Count Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handles slot changes made by the user, when _slotLoading is False, and direct calls from
    ''' loadSlotOption that pass tPage. The page defaults to the selected tab.
    ''' </summary>
    Private Sub slotCombo_Select(sender As Object, e As EventArgs, Optional tPage As TabPage = Nothing)
        If Me._slotLoading = False OrElse tPage IsNot Nothing Then
            Dim tp As TabPage = Me._optionTabCtrl.SelectedTab
            If tPage IsNot Nothing Then
                tp = tPage
            End If
            If Me._typeCombobox.SelectedIndex > -1 Then
                Dim ou = Me._fixedOutdoorUnits.ItemAt(Me._typeCombobox.SelectedIndex)
                If ou IsNot Nothing Then
                    ' For a set, the fixed unit is replaced by the set member matching the
                    ' selected tab index; any other index keeps the set itself.
                    If ou.SetFlag Then
                        Select Case Me._optionTabCtrl.SelectedIndex
                            Case OpTabIndex.Terminal
                                ou = ou.SetUnit1
                            Case OpTabIndex.Unit1
                                ou = ou.SetUnit2
                            Case OpTabIndex.Unit2
                                ou = ou.SetUnit3
                            Case OpTabIndex.Unit3
                                ou = ou.SetUnit4
                            Case OpTabIndex.Unit4
                                ou = ou.SetUnit5
                            Case Else
                                Exit Select
                        End Select
                    End If
                    If ou IsNot Nothing Then
                        Dim sltCmb As ComboBox
                        sltCmb = TryCast(sender, ComboBox)
                        If sltCmb IsNot Nothing Then
                            ' sltCmb is passed as withoutCombo so the combo whose event is running
                            ' is not rebuilt during its own SelectedIndexChanged.
                            Me.RefreshAccCombos(ou, tp, sltCmb)
                        End If
                        If sltCmb.Focused Then
                            Me._optionTabCtrl.SelectedTab.Focus()
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Repaints the outdoor unit drawing from _calcTubingSystem at the picture box's current width,
    ''' using the tube label's font.
    ''' </summary>
    Private Sub _outdoorPicturebox_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles _outdoorPicturebox.Paint
        DrawOutdoorUnit(e.Graphics, Me._calcTubingSystem, Me._tubeLabel1.Font, Me._outdoorPicturebox.Width, _imageManager, Me._largePacPos)
    End Sub

    ''' <summary>
    ''' Puts ts back to the values kept in _tubingSystemCopy, using the large PAC list only when
    ''' _isLargePAC is set and _largePacPos isn't none. Units and tubes are matched by position, so
    ''' the copy needs at least as many units as ts and a tube at each tb.IndexOf.
    ''' </summary>
    Public Sub RollbackInputData(ByRef ts As TubingSystem)
        If Me._isLargePAC AndAlso Me._largePacPos <> GlobalModule.LargePACSysPos.none Then
            ' The first unit's drawing number comes from the name text box, not from the copy.
            ts.LargePACUnits(Me._largePacPos).Units.First.DrawingNumber = Me._outdoornameTextbox.Text

            For i = 0 To ts.LargePACUnits(Me._largePacPos).Units.Count - 1
                Dim unit As OutdoorUnit = ts.LargePACUnits(Me._largePacPos).Units.ItemAt(i)
                Dim bakUnit As OutdoorUnit = Me._tubingSystemCopy.LargePACUnits(Me._largePacPos).Units.ItemAt(i)
                unit.DetailName = bakUnit.DetailName
                unit.Elevation = bakUnit.Elevation
                bakUnit = Nothing
            Next
            For i = 0 To ts.LargePACUnits(Me._largePacPos).Units.Count - 1
                Dim bunit As OutdoorUnit = Me._tubingSystemCopy.LargePACUnits(Me._largePacPos).Units.ItemAt(i)
                Dim unit As OutdoorUnit = ts.LargePACUnits(Me._largePacPos).Units.ItemAt(i)
                unit.OptionBords.Clear()
                ' Option boards are copied key by key from the saved unit, skipping entries whose
                ' value is Nothing.
                For Each op In bunit.OptionBords
                    Dim num As Integer = op.Key
                    If bunit.OptionBords.ContainsKey(num) AndAlso bunit.OptionBords(num) IsNot Nothing Then
                        unit.OptionBords.Add(num, bunit.OptionBords(num))
                    End If
                Next
            Next

            ' Connections are refreshed before the tube values are written back, so the saved
            ' lengths, bend counts and equivalent values are the last ones set.
            ts.Drawing.RefreshUnitFunctionPoints(GlobalModule.InputModeTypes.None)
            ts.Connection.RefreshConnections()

            If Me._tubingSystemCopy.LargePACUnits(Me._largePacPos).OuTubes.Count > 0 Then
                For Each tb In ts.LargePACUnits(Me._largePacPos).OuTubes
                    Dim befoTb As Tube = Me._tubingSystemCopy.LargePACUnits(Me._largePacPos).OuTubes.ItemAt(tb.IndexOf)
                    tb.Length = befoTb.Length
                    tb.EquivalentCoef = befoTb.EquivalentCoef
                    tb.BendCountNormal = befoTb.BendCountNormal
                    tb.BendCountLong = befoTb.BendCountLong
                    tb.EquivalentLength = befoTb.EquivalentLength
                Next
            End If
        Else
            ts.SetTypicalFixedOutdoorUnit(Me._tubingSystemCopy.GetTypicalFixedOutdoorUnit)
            ts.UnitType = CType(Me._tubingSystemCopy.GetTypicalFixedOutdoorUnit.TypeEnum, UnitTypeKeys)
            ts.OutdoorUnits.Typical.DrawingNumber = Me._tubingSystemCopy.OutdoorUnits.Typical.DrawingNumber

            For i = 0 To ts.OutdoorUnits.Count - 1
                Dim unit As OutdoorUnit = ts.OutdoorUnits.ItemAt(i)
                unit.DetailName = Me._tubingSystemCopy.OutdoorUnits.ItemAt(i).DetailName
                unit.Elevation = Me._tubingSystemCopy.OutdoorUnits.ItemAt(i).Elevation
            Next

            For i = 0 To ts.OutdoorUnits.Count - 1
                Dim bunit As OutdoorUnit = Me._tubingSystemCopy.OutdoorUnits.ItemAt(i)
                Dim unit As OutdoorUnit = ts.OutdoorUnits.ItemAt(i)
                unit.OptionBords.Clear()
                For Each op In bunit.OptionBords
                    Dim num As Integer = op.Key
                    If bunit.OptionBords.ContainsKey(num) AndAlso bunit.OptionBords(num) IsNot Nothing Then
                        unit.OptionBords.Add(num, bunit.OptionBords(num))
                    End If
                Next
            Next

            ' Connection tubes are rebuilt and connections refreshed first; the saved tube values
            ' are then copied over them by index.
            ts.Connection.RefreshOutdoorUnitConnectionTubes()
            ts.Connection.RefreshConnections()
            If Me._tubingSystemCopy.OuConnectTubes.Count > 0 Then
                For Each tb In ts.OuConnectTubes
                    Dim befoTb As Tube = Me._tubingSystemCopy.OuConnectTubes.ItemAt(tb.IndexOf)
                    tb.Length = befoTb.Length
                    tb.EquivalentCoef = befoTb.EquivalentCoef
                    tb.BendCountNormal = befoTb.BendCountNormal
                    tb.BendCountLong = befoTb.BendCountLong
                    tb.EquivalentLength = befoTb.EquivalentLength
                Next
            End If
        End If

        ts.FreeCombination = Me._tubingSystemCopy.FreeCombination
        ts.AutoSizeCapacityRatio = Me._tubingSystemCopy.AutoSizeCapacityRatio
        ts.OutdoorunitAutoSize = Me._tubingSystemCopy.OutdoorunitAutoSize
        ts.AutosizeOptionKey = Me._tubingSystemCopy.AutosizeOptionKey
        ts.HighHeating = Me._tubingSystemCopy.HighHeating
        ts.UseHeatMax = Me._tubingSystemCopy.UseHeatMax
    End Sub

#Region "プロパティ関連"
    ''' <summary>
    ''' Takes the first checked radio button whose voltage is available, in the order 230 V, single
    ''' phase, 460 V; returns None when none applies.
    ''' </summary>
    Private Function GetAutosizeOption() As GlobalModule.AutoSizeOptionKey
        Dim autosizeOptionKey As GlobalModule.AutoSizeOptionKey = GlobalModule.AutoSizeOptionKey.None
        If Not Me._isHasNot230V AndAlso Me._autosize230VRadioButton.Checked Then
            autosizeOptionKey = GlobalModule.AutoSizeOptionKey.V208_230
        ElseIf Not Me._isHasNotSinglePhase AndAlso Me._autosizeSinglePhaseRadioButton.Checked Then
            autosizeOptionKey = GlobalModule.AutoSizeOptionKey.V208_230_Single
        ElseIf Not Me._isHasNot460V AndAlso Me._autosize460VRadioButton.Checked Then
            autosizeOptionKey = GlobalModule.AutoSizeOptionKey.V460
        End If

        Return autosizeOptionKey
    End Function

    ''' <summary>
    ''' Reverse of GetAutosizeOption for the three voltage keys; None or any other key leaves the
    ''' radio buttons as they are.
    ''' </summary>
    Private Sub SetAutosizeOptionKey(ByVal key As GlobalModule.AutoSizeOptionKey)
        Select Case key
            Case GlobalModule.AutoSizeOptionKey.V208_230
                Me._autosize230VRadioButton.Checked = True
            Case GlobalModule.AutoSizeOptionKey.V208_230_Single
                Me._autosizeSinglePhaseRadioButton.Checked = True
            Case GlobalModule.AutoSizeOptionKey.V460
                Me._autosize460VRadioButton.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Item 0 is the sales data entry only outside simple mode; in simple mode the performance
    ''' table is the only item and becomes index 0.
    ''' </summary>
    Private Sub SetViewSalesDataControl()
        Me._viewsalesdataComboBox.Items.Clear()
        If RootConstants.IsSimpleMode = False Then
            Me._viewsalesdataComboBox.Items.Add(Me.getString("D0019F0096"))
        End If
        Me._viewsalesdataComboBox.Items.Add(Me.getString("D0019F0097")) '性能表を追加
        Me._viewsalesdataComboBox.SelectedIndex = 0
        Call Me.SetEnableViewSalesDataButton()
    End Sub

    ''' <summary>
    ''' Outside simple mode, the button is enabled only when index 0 is selected and part-load data
    ''' exists. Free combinations or presets check the whole system; otherwise a type must be
    ''' selected, the system must be neither LC nor IMS, and the type's key must have data. Simple
    ''' mode and any other index leave it disabled.
    ''' </summary>
    Private Sub SetEnableViewSalesDataButton()
        Dim viewsalesdata As Boolean = False
        Dim viewpartloadtable As Boolean = False

        If RootConstants.IsSimpleMode Then
            viewpartloadtable = True
        End If

        If viewpartloadtable = False Then
            If Me._viewsalesdataComboBox.SelectedIndex = 0 Then
                viewsalesdata = True
                If Me._calcTubingSystem.FreeCombination OrElse Me._calcTubingSystem.UseFreePreset Then '自由組み合わせの場合
                    If FixedDatas.PartLoadTable.IsExistsOutdoorData(Me._calcTubingSystem, True) = False Then
                        viewsalesdata = False
                    End If

                Else
                    If Me._typeCombobox.SelectedIndex = -1 Then
                        viewsalesdata = False
                    Else
                        Dim outdoorKey As Integer = Me._fixedOutdoorUnits.ItemAt(Me._typeCombobox.SelectedIndex).Key

                        Dim tgtViewPartLoadTable As Boolean = True
                        If Me._activeSystem.IsLC() Then 'Low Capa
                            tgtViewPartLoadTable = False
                        ElseIf Me._activeSystem.IsIMS() Then
                            tgtViewPartLoadTable = False
                        End If

                        If tgtViewPartLoadTable Then
                            If FixedDatas.PartLoadTable.IsExistsOutdoorData(outdoorKey) = False Then
                                viewsalesdata = False
                            End If
                        Else
                            viewsalesdata = False
                        End If
                    End If

                End If
            Else
                'お客様提出資料　２．カタログコンビネーション表は表示OK
            End If
        End If

        Me._viewsalesdataButton.Enabled = viewsalesdata

    End Sub

#End Region

End Class
