' Event handlers for this dialog's room grid and its room detail panel, plus unit conversions
' between stored base values and the document's display units. Each grid row carries its Room
' object as user data in the RoomCols.ROT column, and handlers read and update that object.
' Opening the detail panel stores the row in _roomDetailRow; the close button writes the panel
' back to that row's Room. _showRoomDetail blocks a second opening meanwhile. The _rotCheckAction
' and _keyscroll flags pass state between the key, check and scroll handlers and the load
' calculation.
Imports VALVIRIO.Properties
Imports VALVIRIO.DxfMng
Imports VALVIRIO.SystemDrawing.Functions

Partial Public Class FileProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Room Button Click Event
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RoomButtonClick(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _roomsGrid.CellButtonClick
        '部屋設定を表示中ならイベントは発生させない。
        If _showRoomDetail = True Then
            ' Ignoring the click keeps _roomDetailRow fixed, because the close button writes the
            ' panel values back to whatever row it holds.
            Exit Sub
        End If

        ' The close handler reads this row; nothing else stores it.
        _roomDetailRow = e.Row

        ' The group box Tag holds a resource key whose text has a "$1" placeholder, which the
        ' matching unit label replaces below.
        Dim groupName As String = getString(_ROTGroupBox.Tag.ToString)
        ' Defaults of step 1 and zero decimals apply to both BTU cases, which leave these values
        ' unchanged.
        Dim unitStep As Decimal = 1D
        Dim unitDigit As Integer = 0

        ' Decimal places match the rounding in GetUnitROT: kW/m² shows 2 places with step 0.01,
        ' kW/ft² shows 3 places with step 0.001, and BTU shows whole numbers.
        Select Case CheckROTState()
            Case ROTStatus.kWm2
                groupName = groupName.Replace("$1", "kW/m" & ChrW(178))
                unitDigit = 2
                unitStep = 0.01D
            Case ROTStatus.kWft2
                groupName = groupName.Replace("$1", "kW/ft" & ChrW(178))
                unitDigit = 3
                unitStep = 0.001D
            Case ROTStatus.BTUm2
                groupName = groupName.Replace("$1", "BTU/m" & ChrW(178) & "h")
            Case ROTStatus.BTUft2
                groupName = groupName.Replace("$1", "BTU/ft" & ChrW(178) & "h")
        End Select

        ' Decimal places and increments are set before the values are loaded, so the loaded values
        ' display at the new precision.
        _rotCoolUpDown.DecimalPlaces = unitDigit
        _rotSensibleUpDown.DecimalPlaces = unitDigit
        _rotHeatingUpDown.DecimalPlaces = unitDigit
        _rotCoolUpDown.Increment = unitStep
        _rotSensibleUpDown.Increment = unitStep
        _rotHeatingUpDown.Increment = unitStep

        _ROTGroupBox.Text = groupName

        'Show Room Detail
        Me.SetRoomTabEnable(False)
        ' SetRoomTabEnable is called with False while the panel is open and with True again when
        ' it closes.
        With _roomsGrid
            'Set Name
            _roomNameLabel.Text = .Item(e.Row, RoomCols.Room)
            'Set Density
            Dim rm As Room = .GetUserData(e.Row, RoomCols.ROT)
            _excludeDensityCheckBox.Checked = rm.ExcludeLimitDencity
            _excludeReasonTextBox.Text = rm.ExcludeLimitDencityReason
            'Set ROT
            TextTools.SetNumValue(_rotCoolUpDown, CDec(GetUnitROT(rm.ROTValue.Cooling)))
            TextTools.SetNumValue(_rotSensibleUpDown, CDec(GetUnitROT(rm.ROTValue.Sensible)))
            TextTools.SetNumValue(_rotHeatingUpDown, CDec(GetUnitROT(rm.ROTValue.Heating)))
            ' When the row's ROT cell is unchecked, the ROT group is disabled and the leveling box
            ' is shown cleared, though the Room keeps its own flag.
            If .Item(e.Row, RoomCols.ROT) = True Then
                _ROTGroupBox.Enabled = True
                _disableLevelingCheckBox.Checked = rm.DisableAutoSizeLeveling
            Else
                _ROTGroupBox.Enabled = False
                _disableLevelingCheckBox.Checked = False
            End If
        End With

        ' The panel is brought to the front so it covers the grid; the flag set last is what
        ' blocks a second open.
        _detailPanel.Visible = True
        _detailPanel.BringToFront()
        _showRoomDetail = True

    End Sub

    ''' <summary>
    ''' Editing column 28 is refused when the row's Room says its safety choice is not selectable; a
    ''' row without a Room or without R32Information stays editable.
    ''' </summary>
    Private Sub RoomGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _roomsGrid.BeforeEdit
        If e.Col = 28 Then
            Dim rm As Room = TryCast(_roomsGrid.GetUserData(e.Row, RoomCols.ROT), Room)
            If rm IsNot Nothing AndAlso rm.R32Information IsNot Nothing Then
                If rm.R32Information.SelectableSafety = False Then e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Check changes in some columns trigger recalculation for just that row.
    ''' </summary>
    Private Sub Grid_CheckBox_CheckedChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _roomsGrid.CellChecked
        Dim row As Integer = e.Row
        Dim col As Integer = e.Col

        Select Case col
            ' Column 16 recalculates only while that column is visible; columns 18, 20 and 22
            ' recalculate whenever they are checked or cleared.
            Case 16
                '床面積荷の再計算
                If _roomsGrid.Cols(e.Col).Visible = True Then ReCalcR32Columns(row)

            Case 18, 20, 22
                '床面積荷の再計算
                ReCalcR32Columns(row)

            Case 17, 19, 21

            ' Column 33 recalculates only when it becomes checked; clearing it here changes
            ' nothing. _rotCheckAction is True only while CalcRoomLoad runs.
            Case 33
                'ROT荷重の再計算
                If _roomsGrid.GetCellCheck(row, col) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                    Dim rm As Room = _roomsGrid.GetUserData(e.Row, RoomCols.ROT)
                    If rm IsNot Nothing Then
                        _rotCheckAction = True
                        'ROT荷重の計算
                        CalcRoomLoad(e.Row, rm)
                        _rotCheckAction = False
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' 部屋位置ラベル用(設計データ時)
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub RoomGrid_KeyEnter2(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles _roomsGrid.KeyDownEdit
        ' While an editor is open, only columns 2, 3 and 28 get custom arrow/Enter navigation;
        ' other editors keep their default key handling.
        Select Case _roomsGrid.Col
            Case 2, 3, 28
                '設定用UPDOWNののキー入力制御
                Dim moveRow As Integer = 0
                Dim moveCol As Integer = 0
                If RoomGrid_KeysControl(e.KeyCode, moveRow, moveCol) Then
                    e.Handled = True
                    _roomsGrid.Select(moveRow, moveCol, True)
                    ControlEnter(sender, Nothing)
                End If
        End Select
        ' Reset after every key, because RoomGrid_KeysControl may have set it from the row that
        ' was left.
        _rotCheckAction = False
    End Sub

    ''' <summary>
    ''' Runs when no editor is open; the same navigation applies to every column.
    ''' </summary>
    Private Sub RoomGrid_KeyEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _roomsGrid.KeyDown
        '設定用UPDOWNののキー入力制御
        Dim moveRow As Integer = 0
        Dim moveCol As Integer = 0
        If RoomGrid_KeysControl(e.KeyCode, moveRow, moveCol) Then
            e.Handled = True
            _roomsGrid.Select(moveRow, moveCol, True)
            ControlEnter(sender, Nothing)
        End If
        _rotCheckAction = False
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only for controls whose KeyDown is attached to it
    ''' elsewhere; the navigation is the same as in the grid handlers.
    ''' </summary>
    Private Sub RoomNumeric_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        '設定用UPDOWNののキー入力制御
        Dim moveRow As Integer = 0
        Dim moveCol As Integer = 0
        If RoomGrid_KeysControl(e.KeyCode, moveRow, moveCol) Then
            e.Handled = True
            _roomsGrid.Select(moveRow, moveCol, True)
            ControlEnter(sender, Nothing)
        End If
        _rotCheckAction = False
    End Sub

    ''' <summary>
    ''' Works out the target cell for a navigation key, starting from the current cell, and returns
    ''' True only when the selection should move. Editable columns run from 2 to 33.
    ''' </summary>
    Private Function RoomGrid_KeysControl(ByVal kCode As Keys, ByRef moveRow As Integer, ByRef moveCol As Integer) As Boolean
        Dim selRow As Integer = _roomsGrid.Row
        Dim selCol As Integer = _roomsGrid.Col

        'キーにより移動するタブ位置を指定する
        moveRow = selRow
        moveCol = selCol
        Dim result As Boolean = False
        Select Case kCode
            ' Up stops at the first data row and Down at the last row; at those edges the result
            ' stays False and no move happens.
            Case Keys.Up
                If selRow > _roomsGrid.Rows.Fixed Then
                    moveRow -= 1
                    result = True
                End If
            Case Keys.Down
                If selRow < _roomsGrid.Rows.Count - 1 Then
                    moveRow += 1
                    result = True
                End If
            ' Right and Left step column by column to the next visible one; if none is visible
            ' before column 33 or column 2, the result stays False.
            Case Keys.Right
                While moveCol < 33 AndAlso Not result
                    moveCol += 1
                    If _roomsGrid.Cols(moveCol).IsVisible Then result = True
                End While
            Case Keys.Left
                While moveCol > 2 AndAlso Not result
                    moveCol -= 1
                    If _roomsGrid.Cols(moveCol).IsVisible Then result = True
                End While
            ' Home and End jump straight to column 2 or 33 without checking whether it is visible.
            Case Keys.Home
                If selCol > 2 Then
                    moveCol = 2
                    result = True
                End If
            Case Keys.End
                If selCol < 33 Then
                    moveCol = 33
                    result = True
                End If
            ' Enter moves to the next visible column, skipping 16, 18, 20 and 22; past column 33
            ' it wraps to column 2 of the next row, or of the same row on the last row. Example:
            ' from column 15, Enter lands on 17 if it is visible.
            Case Keys.Enter
                While Not result
                    If moveCol >= 33 Then
                        moveCol = 2
                        If selRow < _roomsGrid.Rows.Count - 1 Then moveRow += 1
                        result = True
                    Else
                        moveCol += 1
                        If moveCol <> 16 AndAlso moveCol <> 18 AndAlso moveCol <> 20 AndAlso moveCol <> 22 AndAlso _roomsGrid.Cols(moveCol).IsVisible Then result = True
                    End If
                End While
        End Select

        If result = True Then
            ' The ROT check state is taken from the row being left, before the selection moves.
            _rotCheckAction = (_roomsGrid.GetCellCheck(selRow, RoomCols.ROT) = C1.Win.C1FlexGrid.CheckEnum.Checked)
            ' The selection move may scroll the grid; this flag makes roomsGrid_Scroll skip that
            ' one scroll instead of resetting the selection.
            _keyscroll = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' 部屋一覧のスクロールイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub roomsGrid_Scroll(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles _roomsGrid.BeforeScroll

        ' A scroll caused by key navigation is consumed once here and leaves the selection alone.
        If _keyscroll = True Then
            _keyscroll = False
            Exit Sub
        End If

        Dim findRange As C1.Win.C1FlexGrid.CellRange
        ' Any open edit is committed before the selection moves, so typed values are not lost.
        _roomsGrid.FinishEditing()
        ' Selects column 2 of the last fixed row, moving the selection off the data cells during a
        ' mouse or scrollbar scroll.
        findRange = _roomsGrid.GetCellRange(_roomsGrid.Rows.Fixed - 1, 2)
        _roomsGrid.Select(findRange)

    End Sub

    ''' <summary>
    ''' 部屋詳細を閉じるボタンイベント
    ''' </summary>
    ''' <param name="sender">閉じるボタン</param>
    ''' <param name="e">なし</param>
    ''' <remarks>
    ''' 部屋詳細(密度制限と冷暖房能力)の内容を保存、表示を変更する<br/>
    ''' </remarks>
    Private Sub _roomDetailCloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _roomDetailCloseButton.Click

        ' Uses the row stored when the panel opened, not the current grid row, which may differ.
        Dim row As Integer = _roomDetailRow
        Dim bt As Room = Me._roomsGrid.GetUserData(row, RoomCols.ROT)

        ' The density exclusion and its reason are saved whether or not ROT is on for the row.
        bt.ExcludeLimitDencity = _excludeDensityCheckBox.Checked
        bt.ExcludeLimitDencityReason = _excludeReasonTextBox.Text
        If Me._roomsGrid.Item(row, RoomCols.ROT) = True Then
            ' Display values go back to base units. Example: in kW/ft², 0.009 / 0.09293046 ≈
            ' 0.0968, which rounds to 0.1 at 2 places.
            bt.ROTValue.Cooling = CDec(GetBaseROT(TextTools.GetNumValue(_rotCoolUpDown, False)))
            bt.ROTValue.Sensible = CDec(GetBaseROT(TextTools.GetNumValue(_rotSensibleUpDown, False)))
            bt.ROTValue.Heating = CDec(GetBaseROT(TextTools.GetNumValue(_rotHeatingUpDown, False)))
            bt.DisableAutoSizeLeveling = _disableLevelingCheckBox.Checked

            'ROT荷重の計算
            _rotCheckAction = True
            CalcRoomLoad(row, bt)
            _rotCheckAction = False
        End If
        ' Hiding the panel and clearing the flag lets RoomButtonClick open the detail panel again.
        _detailPanel.Visible = False
        _showRoomDetail = False
        Me.SetRoomTabEnable(True)
    End Sub

    ''' <summary>
    ''' Check on all rooms above
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _allROTCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _allROTCheckBox.CheckedChanged

        ' Sets or clears column 33 on every data row. Checking recalculates each room's load;
        ' clearing resets each room's ROT values. Unlike the cell handler, this does not touch
        ' _rotCheckAction.
        For i As Integer = Me._roomsGrid.Rows.Fixed To Me._roomsGrid.Rows.Count - 1
            With Me._roomsGrid
                .SetCellCheck(i, 33, If(Me._allROTCheckBox.Checked, C1.Win.C1FlexGrid.CheckEnum.Checked, C1.Win.C1FlexGrid.CheckEnum.Unchecked))
                Dim rm As Room = .GetUserData(i, RoomCols.ROT)
                If Me._allROTCheckBox.Checked Then
                    CalcRoomLoad(i, rm) 'カバー面積の再計算
                Else
                    'Reset Room ROT Value
                    rm.ROTValue.Reset()
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Before a cell editor appears, a NumericUpDown editor is loaded with the cell's value, or
    ''' with its Minimum when the cell is empty.
    ''' </summary>
    Private Sub _roomsGrid_SetupEditor(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _roomsGrid.SetupEditor
        If TypeOf sender Is C1.Win.C1FlexGrid.C1FlexGrid Then
            'C1FlexGridに対する処理
            Dim gridEx As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)

            'Set the editor...
            If TypeOf gridEx.Editor Is NumericUpDown Then
                Dim _editor As NumericUpDown = CType(gridEx.Editor, NumericUpDown)

                'Update the editor if the cell has a value...
                If gridEx.Rows(gridEx.Row).Item(gridEx.Col) IsNot Nothing Then
                    Dim value As String = gridEx.Rows(gridEx.Row).Item(gridEx.Col).ToString
                    ' The cell text goes through ConvertValue.ToDecimal, and SetNumValue puts it
                    ' into the editor.
                    TextTools.SetNumValue(_editor, ConvertValue.ToDecimal(value))
                Else
                    _editor.Value = _editor.Minimum
                End If

                'If The Column Format is a float number.
                If gridEx.Cols(e.Col).Format.Contains(".") Then
                    _editor.Select(0, _editor.Text.Length)
                End If
            End If

        End If
    End Sub

    Private Sub _showGraphButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _showGraphButton.Click
        ' For systems flagged isR454BVRF, a message box shows the computed value instead of the
        ' graph, and the method exits.
        If _activeSystem.isR454BVRF Then
            Dim calcType As GlobalModule.R454B_CalcType = GlobalModule.R454B_CalcType.none
            Dim msgtext As String = ""

            ' Select Case True takes the first checked option in this order; with neither box
            ' checked, the last calculation type is used.
            Select Case True
                Case _legEN378Check.Checked
                    calcType = GlobalModule.R454B_CalcType.ASHRE150_tr1_not120
                    msgtext = "ASHRE15 (tr1" & ChrW(&H2260) & "120)" & vbCrLf
                Case _legICECheck.Checked
                    calcType = GlobalModule.R454B_CalcType.ASHRE152
                    msgtext = "ASHRE15.2" & vbCrLf
                Case Else
                    calcType = GlobalModule.R454B_CalcType.ASHRE150_tr1_120
                    msgtext = "ASHRE15 (tr1=120)" & vbCrLf
            End Select

            Dim mrel As Decimal = CalcR454Refrigerant.Calc_mREL(_activeSystem, calcType)
            MsgBox(msgtext & "mREL : " & mrel.ToString)

            Exit Sub
        End If
        'For R32
        Dim rooms As New List(Of Room)
        ' Gathers each data row that carries a Room and copies the grid's room name into it, so
        ' the dialog sees the names as currently shown.
        For i As Integer = Me._roomsGrid.Rows.Fixed To Me._roomsGrid.Rows.Count - 1
            Dim rm As Room = TryCast(_roomsGrid.GetUserData(i, RoomCols.ROT), Room)
            If rm Is Nothing Then Continue For
            rm.RoomName = _roomsGrid.Item(i, RoomCols.Room).ToString
            rooms.Add(rm)
        Next
        ' The graph dialog opens modally, and only when at least one room was found.
        If rooms.Any Then
            Dim _graphDialog As New R32_GpaphDialog(rooms)
            _graphDialog.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Columns 4 to 11 are hidden while the fold box is checked; redraw is suspended so the grid
    ''' repaints once, not once per column.
    ''' </summary>
    Private Sub _foldTempCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _foldTempCheckBox.CheckedChanged
        Me._roomsGrid.Redraw = False
        For i As Integer = 4 To 11
            Me._roomsGrid.Cols(i).Visible = Not _foldTempCheckBox.Checked
        Next
        Me._roomsGrid.Redraw = True
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only where it is attached elsewhere. Up/down ordering is
    ''' allowed only in manual mode, and column sorting only outside it.
    ''' </summary>
    Private Sub _roomManualOrderCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _roomOrderUpButton.Enabled = _roomManualOrderCheckBox.Checked
        _roomOrderDownButton.Enabled = _roomManualOrderCheckBox.Checked

        ' Leaving manual mode saves the rooms first, before sorting is turned back on and the grid
        ' is re-sorted.
        If Not _roomManualOrderCheckBox.Checked Then SaveRooms(True)

        Me._roomsGrid.Cols(2).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(3).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(4).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(5).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(6).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(7).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(8).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(9).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(10).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(11).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(12).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(14).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(30).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(31).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(32).AllowSorting = Not _roomManualOrderCheckBox.Checked
        Me._roomsGrid.Cols(33).AllowSorting = Not _roomManualOrderCheckBox.Checked

        ' Outside manual mode the grid sorts ascending by column 2 alone. In manual mode every
        ' sort indicator is cleared and LoadRooms redraws the rows from _activeRooms, so they show
        ' the stored order.
        If Not _roomManualOrderCheckBox.Checked Then
            'Manua順指定中は複数ソートは認められない
            _roomsGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 2)
        Else
            'Manual順指定中はソートされない状態とする。
            Me._roomsGrid.Cols(2).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(3).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(4).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(5).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(6).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(7).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(8).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(9).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(10).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(11).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(12).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(14).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(30).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(31).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(32).Sort = C1.Win.C1FlexGrid.SortFlags.None
            Me._roomsGrid.Cols(33).Sort = C1.Win.C1FlexGrid.SortFlags.None

            LoadRooms()

        End If

    End Sub

    ''' <summary>
    ''' Both order buttons share this handler; which button was pressed sets the direction. It swaps
    ''' the selected room with its neighbour in _activeRooms and rebuilds the grid.
    ''' </summary>
    Private Sub _orderingRoomButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _roomOrderDownButton.Click, _roomOrderUpButton.Click

        Dim moveUp As Boolean = sender Is _roomOrderUpButton

        ' At most one row may be selected. Moving up from the first data row or down from the last
        ' row does nothing.
        If Me._roomsGrid.Selection.TopRow > 0 Then
            'カーソルは1行のみ選択でないとだめ
            If Me._roomsGrid.Selection.TopRow = Me._roomsGrid.Selection.BottomRow Then
                If moveUp AndAlso Me._roomsGrid.Selection.TopRow = Me._roomsGrid.Rows.Fixed Then
                    Exit Sub
                ElseIf Not moveUp AndAlso Me._roomsGrid.Selection.TopRow = Me._roomsGrid.Rows.Count - 1 Then
                    Exit Sub
                End If

                ' ソート解除
                SaveRooms(True)

                Dim rm As Room = TryCast(Me._roomsGrid.GetUserData(Me._roomsGrid.Selection.TopRow, RoomCols.ROT), Room)
                If rm IsNot Nothing Then
                    Dim selectedRow As Integer = 0
                    Dim col As Integer = Me._roomsGrid.Col
                    ' rm.IndexOf is used as the room's position in _activeRooms, and the neighbour
                    ' is taken at the position one step away.
                    Dim oldRoomIndex As Integer = rm.IndexOf
                    Dim newIndex As Integer = 0

                    If moveUp Then   '上
                        newIndex = oldRoomIndex - 1
                        selectedRow = Me._roomsGrid.Selection.TopRow - 1
                    Else            '下
                        newIndex = oldRoomIndex + 1
                        selectedRow = Me._roomsGrid.Selection.TopRow + 1
                    End If

                    ' The swap uses two remove/insert pairs. Example: [A,B,C] with B at 1 moving
                    ' up gives newIndex 0 and rmTemp A; the steps give [A,C], [B,A,C], [B,C], then
                    ' [B,A,C].
                    If newIndex >= 0 AndAlso newIndex < Me._activeRooms.Count Then
                        Dim rmTemp As Room = _activeRooms.ItemAt(newIndex)
                        _activeRooms.Remove(rm)
                        _activeRooms.Insert(newIndex, rm)
                        _activeRooms.Remove(rmTemp)
                        _activeRooms.Insert(oldRoomIndex, rmTemp)
                        ' LoadRooms rebuilds the rows from the new order, then the selection
                        ' follows the moved room and keeps the earlier column.
                        LoadRooms()

                        If selectedRow >= Me._roomsGrid.Rows.Fixed AndAlso Me._roomsGrid.Rows.Count > selectedRow Then
                            Me._roomsGrid.Row = selectedRow
                            Me._roomsGrid.Col = col
                        End If
                    End If
                End If
            Else
                MsgBox(getString("D0061M0008"))
            End If

        End If
    End Sub


    ''' <summary>ROTのstate</summary>
    ''' <remarks></remarks>
    Private Function CheckROTState() As ROTStatus


        ' Only the document's capacity and length units choose the result; with no document or an
        ' unmatched pair it returns kWm2, so none is never returned.
        Dim result As ROTStatus = ROTStatus.none

        result = ROTStatus.kWm2

        If CurrentDocument IsNot Nothing Then
            '保存単位と表示単位を比較して必要な単位変換を行う。
            Dim capUnit As PhysicalUnit = CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Capacity)
            Dim lenUnit As PhysicalUnit = CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Length)

            '一致していればそのまま
            Select Case True
                Case capUnit = PhysicalUnit.kW AndAlso lenUnit = PhysicalUnit.metre
                    result = ROTStatus.kWm2
                Case capUnit = PhysicalUnit.kW AndAlso lenUnit = PhysicalUnit.feet
                    result = ROTStatus.kWft2
                    '以下は、運用上ありえないが一応
                Case capUnit = PhysicalUnit.kBTU_h AndAlso lenUnit = PhysicalUnit.feet
                    result = ROTStatus.BTUft2
                Case capUnit = PhysicalUnit.kBTU_h AndAlso lenUnit = PhysicalUnit.metre
                    result = ROTStatus.BTUm2
                Case Else
                    result = ROTStatus.kWm2
            End Select
        End If

        Return result

    End Function

    '>>>2015/10/29 Add Area/Vol/ROT Converter.
    Private Function GetBaseArea(ByVal area As Double) As Double
        ' Turns a display area into the base unit, rounded to 2 decimals. Example with feet:
        ' 107.64 / 10.76391 ≈ 10.0000, which gives 10.
        Dim result As Double = area

        If CurrentDocument IsNot Nothing Then
            Dim lengthUnit = CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Length)

            Select Case lengthUnit
                Case PhysicalUnit.feet
                    result = result / 10.76391
                Case Else
                    '基本単位なので何もしない
            End Select
        End If
        Return Math.Round(result, 2, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' The reverse of GetBaseArea. Example with feet: 10 * 10.76391 = 107.6391, which gives 107.64.
    ''' </summary>
    Private Function GetUnitArea(ByVal area As Double) As Double
        Dim result As Double = area

        If CurrentDocument IsNot Nothing Then
            Dim lengthUnit = CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Length)

            Select Case lengthUnit
                Case PhysicalUnit.feet
                    result = result * 10.76391
                Case Else
                    '基本単位なので何もしない
            End Select
        End If
        Return Math.Round(result, 2, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' Volumes use the same pattern as areas with factor 35.3147. Example with feet: 10 * 35.3147 =
    ''' 353.147, which GetUnitVolume rounds to 353.15.
    ''' </summary>
    Private Function GetBaseVolume(ByVal vol As Double) As Double
        Dim result As Double = vol

        If CurrentDocument IsNot Nothing Then
            Dim lengthUnit = CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Length)

            Select Case lengthUnit
                Case PhysicalUnit.feet
                    result = result / 35.3147
                Case Else
                    '基本単位なので何もしない
            End Select
        End If
        Return Math.Round(result, 2, MidpointRounding.AwayFromZero)
    End Function
    Private Function GetUnitVolume(ByVal vol As Double) As Double
        Dim result As Double = vol

        If CurrentDocument IsNot Nothing Then
            Dim lengthUnit = CurrentDocument.UnitSetting.GetUnitType(PhysicalUnitType.Length)

            Select Case lengthUnit
                Case PhysicalUnit.feet
                    result = result * 35.3147
                Case Else
                    '基本単位なので何もしない
            End Select
        End If
        Return Math.Round(result, 2, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' Install heights are converted by the document's UnitSetting instead of a fixed factor, then
    ''' rounded to 1 decimal; with no document the value only gets rounded.
    ''' </summary>
    Private Function GetBaseInstallHeight(ByVal height As Double) As Double
        Dim result As Double = height

        If CurrentDocument IsNot Nothing Then
            result = CDbl(CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Length, CDec(height)))
        End If
        Return Math.Round(result, 1, MidpointRounding.AwayFromZero)
    End Function
    Private Function GetUnitInstallHeight(ByVal height As Double) As Double

        Dim result As Double = height

        If CurrentDocument IsNot Nothing Then
            result = CDbl(CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Length, CDec(height)))
        End If
        Return Math.Round(result, 1, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' The inverse of GetUnitROT. The rounding digits stay at the kWm2 value, 2 places, whatever
    ''' the display unit.
    ''' </summary>
    Private Function GetBaseROT(ByVal rot As Double) As Double
        Dim result As Double = rot

        Dim digitROT As ROTDigit = ROTDigit.kWm2
        If CurrentDocument IsNot Nothing Then
            Select Case CheckROTState()
                Case ROTStatus.kWm2
                Case ROTStatus.kWft2
                    result = rot / 0.09293046
                Case ROTStatus.BTUm2
                    result = rot / 3412.142
                Case ROTStatus.BTUft2
                    result = rot / 0.09293046 / 3412.142
            End Select
        End If
        Return Math.Round(result, digitROT, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' Converts a base ROT value to display units and rounds to the unit's digits. Example: 0.1 in
    ''' kW/ft² is 0.009293046, which gives 0.009; in BTU/m² it is 341.2142, which gives 341.
    ''' </summary>
    Private Function GetUnitROT(ByVal rot As Double) As Double
        Dim result As Double = rot

        Dim digitROT As ROTDigit = ROTDigit.kWm2
        If CurrentDocument IsNot Nothing Then
            Select Case CheckROTState()
                Case ROTStatus.kWm2
                    digitROT = ROTDigit.kWm2
                Case ROTStatus.kWft2
                    result = rot * 0.09293046
                    digitROT = ROTDigit.kWft2
                Case ROTStatus.BTUm2
                    result = rot * 3412.142
                    digitROT = ROTDigit.BTU
                Case ROTStatus.BTUft2
                    result = rot * 3412.142 * 0.09293046
                    digitROT = ROTDigit.BTU
            End Select
        End If
        Return Math.Round(result, digitROT, MidpointRounding.AwayFromZero)
    End Function

    ''' <summary>
    ''' Display unit combinations chosen by CheckROTState; none is its starting value and is never
    ''' returned.
    ''' </summary>
    Private Enum ROTStatus
        none
        kWm2
        kWft2
        BTUm2
        BTUft2
    End Enum
    ''' <summary>
    ''' These values are used directly as the decimal places for Math.Round in the ROT converters
    ''' and match the DecimalPlaces set in RoomButtonClick.
    ''' </summary>
    Private Enum ROTDigit
        kWm2 = 2
        kWft2 = 3
        BTU = 0
    End Enum
    '<<<2015/10/29 End

End Class
