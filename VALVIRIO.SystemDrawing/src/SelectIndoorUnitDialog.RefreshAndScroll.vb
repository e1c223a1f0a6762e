' Picks an outdoor unit for the indoor units chosen in the dialog, and handles editing, scrolling
' and Enter-key movement in the indoor unit grid. RefreshOutdoorUnit reads the capacity total from
' _totalC1FlexGrid and tallies the quantities in _iuDic. It then filters the fixed outdoor unit
' catalogue and takes the smallest unit whose capacity code reaches the total. It writes that unit
' into _outdoorunitC1FlexGrid and its Tag, and shows or hides _errorMessageLabel. The grid
' handlers restyle and store edited numeric values, and redraw the column 3 unit images after
' scrolls, for blocks of rows that each belong to one unit. NextGrid moves the current cell to the
' next or previous editable cell, restarts the editor there, and hands focus to the next control
' once the grid runs out of cells.
Partial Public Class SelectIndoorUnitDialog
    Inherits DialogBase

#Region "定数"





    ''' <summary>基準能力を設定することでチェックする列の基準値と同じになる値</summary>
    ''' <remarks>基準能力を変更する場合は使用するデータはなくなる</remarks>
    Private Const _editableNumericStyle As String = "Editable"

    ''' <summary>基準能力を変更した場合の編集可能な行で値が0以外になった場合</summary>
    Private Const _editableNumericValueChangeStyle As String = "EditableValueChanged"





#End Region

#Region "プロパティ"


#End Region

#Region "全体"

    ''' <summary>
    ''' 室外機を更新する
    ''' </summary>
    Private Sub RefreshOutdoorUnit()
        ' The total comes from the user data of cell (0,1) of the totals grid. Anything but a
        ' boxed Decimal, Nothing included, leaves it at 0, and a zero total skips outdoor unit
        ' selection and both error messages.
        Dim totalCapacityCode As Decimal = 0
        Dim userData As Object = _totalC1FlexGrid.GetUserData(0, 1)
        If userData IsNot Nothing AndAlso TypeOf userData Is Decimal Then
            totalCapacityCode = CDec(userData)
        End If

        ' totalCount and libraryCount add up quantities (the dictionary values), not distinct
        ' units. If _iuDic is Nothing both stay 0, so allLibrary below comes out True.
        Dim totalCount As Integer = 0
        Dim maxCapacity As Decimal = 0
        Dim libraryCount As Integer = 0
        Dim haveLibrary As Boolean = False

        If _iuDic IsNot Nothing Then
            ' Only when the build region key is Asia do units with the ModelChangeCS special
            ' action count toward libraryCount, besides units of the DxNa division type.
            Dim specialLibrary As Boolean = (Model.GlobalModule.GetBuildRegionKey() = Model.GlobalModule.FirstRegionKeys.Asia) '⇒特殊室内機のないマレーシア・フィリピンの国コードである国の場合に判定を行う
            Dim autoSizeRatio As Decimal = 100
            ' autoSizeRatio is overwritten on every pass, so the ratio used after the loop is the
            ' one from the last unit enumerated.
            For Each item As Model.FixedIndoorUnit In _iuDic.Keys
                totalCount += _iuDic(item)
                autoSizeRatio = item.AutoSizeCapacityRatio(_document.ActiveSystem.SystemDivision)
                ' maxCapacity ends as the largest indoor capacity code, and is compared below
                ' against each outdoor unit's MaxIndoorCapCode.
                maxCapacity = Math.Max(maxCapacity, item.CapacityCode)

                If (item.Division IsNot Nothing AndAlso item.Division.TypeEnum = Model.GlobalModule.ProductType.DxNa) OrElse _
                (specialLibrary AndAlso item.SpecialActionKey = Model.SpecialActionKeys.ModelChangeCS) Then
                    libraryCount += _iuDic(item)
                End If

                ' haveLibrary enables the single-unit exemption from the connection limit below.
                ' It can only become True while _iuDic is not Nothing.
                If _document.ActiveSystem.DxIfType <> Model.GlobalModule.DxIFType.Switch AndAlso item.IsDxKit Then '自動選定で使うためDxKitがあるかを記録
                    haveLibrary = True
                End If

            Next item

            '表示容量は基準能力×容量比率でよいか？⇒QMPでは通常モードと同じ方法で容量比率を計算するという仕様だが、作成中なので考慮していない
            If autoSizeRatio <> 100 Then
                ' A ratio other than 100 scales the total that outdoor units must reach. For
                ' example, a total of 100 with ratio 80 becomes 100 * (100 / 80) = 125.
                totalCapacityCode = totalCapacityCode * (100 / autoSizeRatio)
            End If

            ' The ratio is stored on the active system only when there is an indoor unit
            ' dictionary.
            _document.ActiveSystem.AutoSizeCapacityRatio = autoSizeRatio
        End If

        '全制御ライブラリの場合　smms-uシリーズで使用するため外から宣言
        Dim allLibrary As Boolean = (libraryCount = totalCount)
        ' When the system's unit type is DirectExpansionCoil, outdoor units of that type pass the
        ' type check below whatever _changeEfficiency holds.
        Dim firstAntiCorrosion As Boolean = _document.ActiveSystem.UnitType = Model.UnitTypeKeys.DirectExpansionCoil
        ' Keyed by capacity code, so the first catalogue unit that passes every filter wins its
        ' code and later units with the same code are skipped. The SortedList keeps the codes in
        ' ascending order.
        Dim firstOUDic As New SortedList(Of Decimal, Model.FixedOutdoorUnit)

        '室外機選定で使用する項目を確定する
        _changeEfficiency = _preEfficiency
        ' Both keys keep their enum default unless a voltage radio button below sets them. The
        ' filter still compares fou.Voltage and fou.Phase against them whenever an auto-size
        ' option is active.
        Dim voltageKey As Model.GlobalModule.VoltageKeys = Nothing
        Dim phaseKey As Model.GlobalModule.PhaseKeys = Nothing
        ' With the free preset the combo's type replaces the efficiency, and _autoSizeOptionKey is
        ' not reset in this branch. Otherwise the high-efficiency radio maps HeatRecovery to
        ' HighEfficiency and any other type to None, and None later matches NormalHear units.
        If _useOuFreePreset Then
            If _typeCombo.SelectedItem IsNot Nothing Then
                _changeEfficiency = CType(_typeCombo.SelectedItem, Model.UnitTypeKeys)
            End If
        Else
            If _highEffRadioButton.Checked Then
                If _preEfficiency = Model.UnitTypeKeys.HeatRecovery Then
                    _changeEfficiency = Model.UnitTypeKeys.HighEfficiency
                Else
                    _changeEfficiency = Model.UnitTypeKeys.None
                End If
            End If

            ' Reset first, so a hidden voltage group or no checked radio button means no voltage
            ' or phase filtering.
            _autoSizeOptionKey = Model.GlobalModule.AutoSizeOptionKey.None

            If _ouSelectVoltageGroupBox.Visible Then
                If _autosize230VRadioButton.Checked Then
                    voltageKey = Model.GlobalModule.VoltageKeys._230V
                    _autoSizeOptionKey = Model.GlobalModule.AutoSizeOptionKey._230V
                ElseIf _autosizeSinglePhaseRadioButton.Checked Then
                    voltageKey = Model.GlobalModule.VoltageKeys._230V
                    phaseKey = Model.GlobalModule.PhaseKeys.Single_Phase
                    _autoSizeOptionKey = Model.GlobalModule.AutoSizeOptionKey._230V_Single_Phase
                ElseIf _autosize460VRadioButton.Checked Then
                    voltageKey = Model.GlobalModule.VoltageKeys._460V
                    _autoSizeOptionKey = Model.GlobalModule.AutoSizeOptionKey._460V
                End If
            End If
        End If

        '条件に合う室外機を能力コードごとに取得
        For Each fou As Model.FixedOutdoorUnit In Model.FixedDatas.OutdoorUnits

            ' Hidden catalogue units are never offered.
            If fou.HideFlag Then
                Continue For
            End If

            ' Only units of the active system's division are considered.
            If fou.DivisionKey <> _document.ActiveSystem.SystemDivision.Key Then
                Continue For
            End If

            ' The unit's region list must contain the document's second region.
            If fou.RegionKeys.Contains(CInt(_document.Properties.SecondRegion)) = False Then
                Continue For
            End If

            ' An empty Cycle list means the unit fits every cycle. Otherwise the document's cycle
            ' must be listed.
            If fou.Cycle.Count <> 0 AndAlso fou.Cycle.Contains(CInt(_document.Properties.Cycle)) = False Then
                Continue For
            End If

            ' A MaxIndoorCapCode of 0 means the unit has no connection-capacity limit.
            If fou.MaxIndoorCapCode <> 0 Then
                '最大接続容量≠0の場合、最大接続容量コード＞0室内機容量コードの最大値の室外機を非表示

                'DXｷｯﾄを使う点検口有り内蔵カセット4方向は例外的に選定ロジックから除外
                'IF文を二重にするのは1)DXｷｯﾄを使う点検口無し内蔵カセットと壁掛けが選択されるおそれがあるため 2)最大接続容量判定から除外するということが一目でわかるようにする
                If haveLibrary AndAlso _iuDic.Count = 1 Then
                    ' The exemption needs exactly one indoor unit entry with quantity 1 while
                    ' haveLibrary is set. Only then does the GoTo skip the capacity limit check.
                    Dim firstIU As KeyValuePair(Of Model.FixedIndoorUnit, Integer) = _iuDic.First()
                    If firstIU.Value = 1 Then '室内機が1つの場合のみ
                        GoTo CheckEfficiency
                    End If
                End If

                ' For example, a largest indoor code of 56 against a MaxIndoorCapCode of 45 drops
                ' this outdoor unit.
                If maxCapacity > fou.MaxIndoorCapCode Then '最大接続容量を超える場合ははとばす
                    Continue For
                End If
            End If

' Select Case True takes the first true case, so any one of the three type matches is enough.
CheckEfficiency:
            Dim targetEfficiency As Boolean = False
            Select Case True
                Case firstAntiCorrosion AndAlso fou.TypeEnum = Model.UnitTypeKeys.DirectExpansionCoil
                    targetEfficiency = True
                Case fou.TypeEnum = _changeEfficiency
                    targetEfficiency = True
                Case _changeEfficiency = Model.UnitTypeKeys.None AndAlso fou.TypeEnum = Model.UnitTypeKeys.NormalHear
                    targetEfficiency = True
            End Select

            If targetEfficiency Then
                ' With an auto-size option set, both voltage and phase must equal the chosen keys
                ' before the unit can be added.
                If _autoSizeOptionKey <> Model.GlobalModule.AutoSizeOptionKey.None Then
                    If fou.Voltage = voltageKey AndAlso fou.Phase = phaseKey AndAlso firstOUDic.ContainsKey(fou.CapacityCode) = False Then

                        ' When the system requires anti-corrosion, only anti-corrosion units are
                        ' added. Otherwise units of both kinds qualify.
                        If _document.ActiveSystem.AntiCorrosion Then
                            If _document.ActiveSystem.AntiCorrosion = fou.IsAntiCorrosion Then
                                firstOUDic.Add(fou.CapacityCode, fou)
                            End If
                        Else
                            firstOUDic.Add(fou.CapacityCode, fou)
                        End If

                    End If
                ElseIf firstOUDic.ContainsKey(fou.CapacityCode) = False Then
                    If _document.ActiveSystem.AntiCorrosion Then
                        If _document.ActiveSystem.AntiCorrosion = fou.IsAntiCorrosion Then
                            firstOUDic.Add(fou.CapacityCode, fou)
                        End If
                    Else
                        firstOUDic.Add(fou.CapacityCode, fou)
                    End If
                End If

            End If
        Next

        Dim outdoorunit As Model.FixedOutdoorUnit = Nothing

        ' With a zero total no unit is chosen, the outdoor grid shows dashes, and no error
        ' appears.
        If totalCapacityCode > 0 Then

            '基準能力以上の室外機を能力の小さい順に並べる
            Dim ouMaxSelected = From _outdoorunitC1 In firstOUDic.Values Where _outdoorunitC1.CapacityCode >= totalCapacityCode Order By _outdoorunitC1.CapacityCode

            'smms-uシリーズの特殊絞込み処理
            If _document.ActiveSystem.IsSMMS_u_Standard Then

                If allLibrary Then
                    ouMaxSelected = From _outdoorunitC1 In firstOUDic.Values Where _outdoorunitC1.CapacityCode >= totalCapacityCode Order By _outdoorunitC1.CapacityCode
                End If

                If haveLibrary Then
                    ouMaxSelected = From _outdoorunitC1 In firstOUDic.Values Where _outdoorunitC1.CapacityCode >= totalCapacityCode Order By _outdoorunitC1.CapacityCode
                End If

            End If

            'smms-infシリーズの特殊絞込み処理（特定の機種のみ特殊動作をする）
            If _document.ActiveSystem.IsSMMS_Infinity_Standard Then
                If allLibrary Then
                    ouMaxSelected = _
                        From _outdoorunitC1 In firstOUDic.Values Where _outdoorunitC1.CapacityCode >= totalCapacityCode Order By _outdoorunitC1.CapacityCode

                End If
            End If

            'なにか一つでも室外機が選定された場合は最初の室外機を表示する
            If ouMaxSelected IsNot Nothing AndAlso ouMaxSelected.Count > 0 Then
                ' The query keeps codes at or above the total in ascending order, so First is the
                ' smallest that suffices. For example, codes 80, 100 and 125 with a total of 90
                ' give 100.
                outdoorunit = ouMaxSelected.First
            End If

        End If

        _outdoorunitC1FlexGrid.SuspendLayout()
        ' The Tag holds the chosen unit, or Nothing when none fits.
        _outdoorunitC1FlexGrid.Tag = outdoorunit

        If outdoorunit IsNot Nothing Then

            Dim ouModelName As String = String.Empty

            '20131209 腐蝕性判定追加
            ouModelName = outdoorunit.ModelName(_document.ActiveSystem.AntiCorrosion)

            ' Row 0 shows the model name chosen for the anti-corrosion setting. Rows 1 and 2 show
            ' cooling and heating capacity, converted from the kW base unit and formatted with
            ' _strForm.
            _outdoorunitC1FlexGrid(0, 1) = ouModelName
            _outdoorunitC1FlexGrid(1, 1) = _unitSet.BaseUnitToUnit(Model.GlobalModule.PhysicalUnitType.CapKw, outdoorunit.CoolCapacity).ToString(_strForm)
            _outdoorunitC1FlexGrid(2, 1) = _unitSet.BaseUnitToUnit(Model.GlobalModule.PhysicalUnitType.CapKw, outdoorunit.HeatCapacity(_document.ActiveSystem.UseHeatMax)).ToString(_strForm)
        Else
            ' Dashes mark that no outdoor unit matched.
            _outdoorunitC1FlexGrid(0, 1) = "-"
            _outdoorunitC1FlexGrid(1, 1) = "-"
            _outdoorunitC1FlexGrid(2, 1) = "-"

        End If
        _outdoorunitC1FlexGrid.ResumeLayout()

        Dim key As Integer = _document.ActiveSystem.SystemDivisionKey

        Dim iuMaxCount As Integer = 0

        If outdoorunit IsNot Nothing Then

            ' The limit steps up through the second and third tiers only while the count exceeds
            ' the current tier, and a tier is used only when it is above 0. For example, tiers 8,
            ' 12 and 16 with 10 units give 12, and with 20 units give 16, which triggers the
            ' second error.
            iuMaxCount = outdoorunit.MaxIndoorunits

            If outdoorunit.MaxIndoorunits2 > 0 AndAlso totalCount > iuMaxCount Then
                iuMaxCount = outdoorunit.MaxIndoorunits2
                If outdoorunit.MaxIndoorunits3 > 0 AndAlso totalCount > iuMaxCount Then
                    iuMaxCount = outdoorunit.MaxIndoorunits3
                End If
            End If

        End If


        '約物用の室内機をチェックする
        Dim other As Boolean = False


        '室内機容量が１つでもある場合は、必ずチェックを行う事
        If totalCapacityCode > 0 AndAlso outdoorunit Is Nothing Then
            ' Shown when there is a capacity total but no catalogue unit passed the filters.
            _errorMessageLabel.Text = getString("D0029M0000")
            _errorMessageLabel.Visible = True
        ElseIf totalCapacityCode > 0 AndAlso iuMaxCount < totalCount AndAlso other = False Then
            ' Shown when a unit was found but more indoor units are chosen than its allowed count.
            _errorMessageLabel.Text = getString("D0029M0001")
            _errorMessageLabel.Visible = True
        Else
            _errorMessageLabel.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Restyles the active grid's current cell by value: 0 takes the Editable style and any other
    ''' value takes EditableValueChanged. The style is replaced only when it differs, and the parsed
    ''' value is written into the cell on every change.
    ''' </summary>
    Private Sub _numericUpDown_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim numericUpDown As NumericUpDown = TryCast(sender, NumericUpDown)
        If numericUpDown IsNot Nothing Then
            Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = getActiveGrid()
            If (grid IsNot Nothing) Then

                Dim newStyle As C1.Win.C1FlexGrid.CellStyle = Nothing
                If numericUpDown.Value = 0 Then
                    newStyle = grid.Styles(_editableNumericStyle)
                Else
                    newStyle = grid.Styles(_editableNumericValueChangeStyle)
                End If

                If (grid.GetCellStyle(grid.Row, grid.Col).Equals(newStyle) = False) Then
                    grid.SetCellStyle(grid.Row, grid.Col, newStyle)
                End If

                grid.SetData(grid.Row, grid.Col, Model.TextTools.GetNumValue(numericUpDown, False))

            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before the indoor grid scrolls. The scroll is cancelled when a NumericUpDown editor is
    ''' open and the new top row would be negative, or when both the current row and the new bottom
    ''' row are the last row. Any other scroll first commits the open edit.
    ''' </summary>
    Private Sub _indoorunitsC1FlexGrid_BeforeScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs)
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        If (grid IsNot Nothing) Then

            If grid.Editor IsNot Nothing AndAlso TypeOf (grid.Editor) Is NumericUpDown Then
                Dim lastRowIndex As Integer = grid.Rows.Count - 1
                If e.NewRange.TopRow < 0 OrElse (e.NewRange.BottomRow = lastRowIndex AndAlso grid.Row = lastRowIndex) Then
                    e.Cancel = True
                    Exit Sub
                Else
                    ' These edit options stay in place until RowColChange or Leave set the grid's
                    ' options back.
                    grid.EditOptions = CType(127, C1.Win.C1FlexGrid.EditFlags)
                    grid.FinishEditing()
                End If
            End If

            grid.Invalidate()

        End If

    End Sub

    ''' <summary>
    ''' Walks from the first non-fixed row in steps of four rows, one block per unit, and redraws
    ''' the column 3 image of each block that shows. Redraw is turned off meanwhile so the updates
    ''' paint together.
    ''' </summary>
    Private Sub grid_Scrolled(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs)
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        If (grid IsNot Nothing) Then

            grid.Redraw = False

            'DrawBackBitmapの処理を行うのは見えてる行の範囲
            Dim rowIndex As Integer
            Dim rowIndexStart As Integer = grid.Rows.Fixed
            For rowIndex = rowIndexStart To grid.BottomRow Step 4
                Dim drawTopIndex As Integer = 0
                Dim isDrawTopImage As Boolean = False
                ' A block that starts above TopRow but reaches it is only partly visible. Its
                ' image gets drawTopIndex, the height of TopRow's column 3 cell. For example, with
                ' Fixed 1 and TopRow 3, the block at row 1 spans rows 1 to 4.
                If rowIndex < grid.TopRow AndAlso rowIndex + 3 >= grid.TopRow Then
                    isDrawTopImage = True
                    drawTopIndex = grid.GetCellRect(grid.TopRow, 3).Height
                End If
                If rowIndex >= grid.TopRow AndAlso rowIndex <= grid.BottomRow Then
                    isDrawTopImage = True
                End If

                If isDrawTopImage Then
                    Dim rowUserData As Object = grid.Rows(rowIndex).UserData
                    If rowUserData IsNot Nothing Then
                        ' Rows whose user data is an empty string are blank blocks and get no
                        ' image.
                        Dim unitID As String = rowUserData.ToString()
                        If unitID <> "" Then
                            Dim cr As C1.Win.C1FlexGrid.CellRange = grid.GetCellRange(rowIndex, 3, rowIndex + 3, 3)
                            ' The old image is cleared before the new one is assigned.
                            cr.Image = Nothing
                            cr.Image = getIndoorUnitImage(unitID, 83, 70, drawTopIndex)
                            cr.StyleNew.ImageAlign = Global.C1.Win.C1FlexGrid.ImageAlignEnum.CenterTop
                            grid.Invalidate(cr)
                        End If
                    End If
                End If
            Next

            grid.Redraw = True

        End If

    End Sub

    ''' <summary>
    ''' Redraws images after a scroll. It starts one row above the new top row (unless that row is
    ''' 0) and rounds down to the start of that row's block.
    ''' </summary>
    Private Sub _indoorunitsC1FlexGrid_AfterScroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs)
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        If (grid IsNot Nothing) Then
            Dim firstRow As Integer = e.NewRange.TopRow
            If e.NewRange.TopRow > 0 Then
                firstRow -= 1
            End If

            If firstRow >= 0 Then
                ' The "\" here is integer division, which truncates, so the block index is that
                ' of the block containing firstRow.
                ' For example, with Fixed 1 and _unitRows 4, firstRow 4 gives 0 and row 1, while
                ' firstRow 5 gives 1 and row 5. _unitRows
                ' must be nonzero.
                Dim rowIndex As Integer = ((firstRow - grid.Rows.Fixed) \ _unitRows) * _unitRows + grid.Rows.Fixed

                ' Only the first block drawn gets this height as its offset. Later blocks pass -1.
                Dim topIndex As Integer = grid.GetCellRect(rowIndex, 3).Height
                Dim isFirst As Boolean = True

                Do
                    ' The loop stops at the first row without String user data, or once it reaches
                    ' the new bottom row or the last row. Do...Loop While always draws at least
                    ' one block.
                    Dim unitID As String = TryCast(grid.Rows(rowIndex).UserData, String)
                    If unitID Is Nothing Then
                        Exit Do
                    End If
                    Dim cr As C1.Win.C1FlexGrid.CellRange = grid.GetCellRange(rowIndex, 3, rowIndex + _unitRows - 1, 3)
                    If isFirst Then
                        cr.Image = getIndoorUnitImage(unitID, 83, 70, topIndex)
                        isFirst = False
                    Else
                        cr.Image = getIndoorUnitImage(unitID, 83, 70, -1)
                    End If

                    rowIndex += _unitRows
                Loop While rowIndex < e.NewRange.BottomRow AndAlso rowIndex < grid.Rows.Count - 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Row/column changes set the edit options back to this value, replacing the one set in
    ''' BeforeScroll.
    ''' </summary>
    Private Sub _indoorunitsC1FlexGrid_RowColChange(ByVal sender As Object, ByVal e As EventArgs)
        '20120521添付で使うから設定解除 いい設定か＞【FreeStockevent】
        TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid).EditOptions = CType(55, C1.Win.C1FlexGrid.EditFlags)
    End Sub

    ''' <summary>
    ''' Leaving the grid sets the same edit options as a row/column change.
    ''' </summary>
    Private Sub _indoorunitsC1FlexGrid_Leave(ByVal sender As Object, ByVal e As EventArgs)
        TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid).EditOptions = CType(55, C1.Win.C1FlexGrid.EditFlags)
    End Sub

    Private Sub _indoorunitsC1FlexGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        ' Handled is True only when NextGrid acted on Enter, so all other keys keep the grid's
        ' default handling.
        e.Handled = NextGrid(grid, e.KeyCode, e.Shift)
    End Sub

    Private Sub _indoorunitsC1FlexGrid_KeyDownEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs)
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        ' Enter pressed while an editor is open goes through the same navigation as Enter without
        ' one.
        e.Handled = NextGrid(grid, e.KeyCode, e.Shift)
    End Sub

    ''' <summary>
    ''' Enterキーで入力可能なセルへ
    ''' </summary>
    Private Function NextGrid(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal keyCode As System.Windows.Forms.Keys, _
                          ByVal shift As Boolean) As Boolean
        ' Returns False for a Nothing grid or any key but Enter. Every Enter on a grid returns
        ' True, even when focus leaves the grid.
        Dim result As Boolean = False
        If grid Is Nothing OrElse keyCode <> Keys.Enter Then
            Return result
        End If

        ' Whether an editor was open is recorded before moving, so that state can be brought into
        ' the new cell.
        Dim editing As Boolean = (grid.Editor IsNot Nothing)
        If shift = False Then  '後ろへ
            Do
                If grid.Col + 1 < grid.Cols.Count Then
                    '次の列があれば、次のセルへ
                    grid.Col = grid.Col + 1

                    '室内機以外の場合
                    If (grid.Row - _indoorunitsC1FlexGrid.Rows.Fixed) Mod _unitRows <> 3 Then
                        ' Jumps to the last row of the current block. For example, with Fixed 1
                        ' and _unitRows 4, row 2 has offset 1 and moves to 1 + 3 + 0 = 4.
                        grid.Row = _indoorunitsC1FlexGrid.Rows.Fixed + _unitRows - 1 + ((grid.Row - _indoorunitsC1FlexGrid.Rows.Fixed) \ _unitRows) * _unitRows
                    End If

                ElseIf grid.Row + 1 < grid.Rows.Count Then
                    '次の列がなければ、次の行の1列目へ
                    grid.Col = 4
                    ' Wraps to column 4 of the next row, since column 4 is the first column
                    ' navigation stops at.
                    grid.Row = grid.Row + 1
                Else
                    '現在コントロールのParentコントロールへフォーカスを移す
                    grid.Parent.SelectNextControl(CType(grid, Control), True, True, True, True)
                    ' Past the last cell, focus moves forward to the next control in tab order.
                    Exit Do
                End If
                ' Movement repeats until the landing cell is reported editable.
                If IsIndoorunitGridCellEditable(grid, grid.Row, grid.Col) Then
                    Exit Do
                End If
            Loop
            ' Outside column 4 the editor is restarted only if one was open before, and its text
            ' is selected so typing replaces it. In column 4 editing starts only when none was
            ' open.
            If grid.Col <> 4 Then  '最初の列以外
                If editing AndAlso grid.Editor Is Nothing Then
                    grid.StartEditing()
                End If
                If grid.Editor IsNot Nothing Then
                    Dim textBox As TextBox = TryCast(grid.Editor, TextBox)
                    If textBox IsNot Nothing Then
                        textBox.SelectAll()
                    End If
                    Dim numericUpDown As NumericUpDown = TryCast(grid.Editor, NumericUpDown)
                    If numericUpDown IsNot Nothing Then
                        numericUpDown.Select(0, Integer.MaxValue)
                    End If
                End If
            Else  '最初の列
                If editing = False AndAlso grid.Editor Is Nothing Then
                    grid.StartEditing()
                End If
            End If
        Else '前へ
            Do
                ' Going back stops at column 4, so columns left of it are never reached.
                If grid.Col - 1 >= 0 AndAlso grid.Col <> 4 Then
                    '前の列があれば、前のセルへ
                    grid.Col = grid.Col - 1
                    '最初の列の外なら
                ElseIf grid.Row > _indoorunitsC1FlexGrid.Rows.Fixed + _unitRows - 1 AndAlso grid.Col = 4 Then
                    '先頭以外の行であれば、前の行の最後の列へ

                    'gridとindoorunitsC1FlexGridのRows.Fixedが異なる場合は行のオフセットを合わせる必要あり
                    grid.Col = grid.Cols.Count - 1
                    ' Moves to the last column of the previous block's last row. For example, with
                    ' Fixed 1 and _unitRows 4, row 8 gives 1 + 3 + ((7 \ 4) - 1) * 4 = 4.
                    grid.Row = _indoorunitsC1FlexGrid.Rows.Fixed + _unitRows - 1 + ((grid.Row - _indoorunitsC1FlexGrid.Rows.Fixed) \ _unitRows - 1) * _unitRows
                Else
                    '現在コントロールのParentコントロールへフォーカスを移す
                    grid.Parent.SelectNextControl(CType(grid, Control), False, True, True, True)
                    ' Before the second block's rows, focus moves back to the previous control in
                    ' tab order.
                    Exit Do
                End If

                If IsIndoorunitGridCellEditable(grid, grid.Row, grid.Col) Then
                    Exit Do
                End If
            Loop
            ' Restores the editor the same way as the forward direction.
            If grid.Col <> 4 Then  '最初の列以外
                If editing AndAlso grid.Editor Is Nothing Then
                    grid.StartEditing()
                End If
                If grid.Editor IsNot Nothing Then
                    Dim textBox As TextBox = TryCast(grid.Editor, TextBox)
                    If textBox IsNot Nothing Then
                        textBox.SelectAll()
                    End If
                    Dim numericUpDown As NumericUpDown = TryCast(grid.Editor, NumericUpDown)
                    If numericUpDown IsNot Nothing Then
                        numericUpDown.Select(0, Integer.MaxValue)
                    End If
                End If
            Else  '最初の列
                If editing = False AndAlso grid.Editor Is Nothing Then
                    grid.StartEditing()
                End If
            End If
        End If
        result = True
        Return result
    End Function

#End Region

End Class
