' Builds the capacity-rank table in the indoor-unit selection grid. Two header rows label one
' column per capacity rank. Below them, each division gets a block of _unitRows rows: a label
' column, then merged columns for the type name, the image and the PMV checkbox, then the rank
' columns. Outdoor-unit divisions are split into one block for each control board count from 2 to
' 4 that has units, so rows are added or removed as blocks are written. Each unit with a matching
' rank column shows its cooling, sensible and heating capacities plus an editable count of
' active-system indoor units that name it as master. Blocks alternate background colours.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports VALVIRIO.SystemDrawing.Control
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class SelectIndoorUnitDialog
    Inherits DialogBase






#Region " Readonly fields / fields "

#End Region

#Region " private method "

    ''' <summary>
    ''' 室内機Z表の設定処理です。
    ''' </summary>
    ''' <param name="targetGrid">更新対象のグリッドコントロール</param>
    ''' <param name="targetIndoorunits">更新対象の室内機データテーブル[室内機 KEY]</param>
    Private Sub setGridData(ByVal targetGrid As C1FlexGrid, _
                            ByVal targetIndoorunits As SortedList(Of Long, FixedIndoorUnit), _
                            ByVal targetIndoorunitDivisions As SortedList(Of Integer, FixedIndoorUnitDivision), _
                            ByVal capacityRanks As SortedList(Of Integer, Decimal))

        '------------------------------------
        'カラー設定
        Dim coolly As Color = Color.FromArgb(204, 255, 255) '薄い水色-冷房専用
        Dim cool As Color = Color.FromArgb(141, 180, 226)   '水色-冷暖房
        Dim heat As Color = Color.FromArgb(230, 184, 183)   '赤色-暖房

        '------------------------------------ 
        'グリッドに行を追加
        targetGrid.Rows.Count = targetGrid.Rows.Fixed
        ' Cutting back to the fixed rows first drops rows from any earlier fill. One block per
        ' division is then preallocated, and the outdoor-unit branch grows or shrinks this total
        ' as it writes blocks.
        targetGrid.Rows.Count = targetGrid.Rows.Fixed + targetIndoorunitDivisions.Count * _unitRows

        ' First row of the block being filled, advanced by _unitRows after each block is written.
        Dim currRowIndex As Int32 = targetGrid.Rows.Fixed
        ' Despite its name, this counts capacity-rank columns, not rows; rank columns begin at
        ' column 5.
        Dim currRowIndexDistinct As Integer = 0

        '　列数再指定 能力帯ヘッダーは除く
        targetGrid.Cols.Count = targetGrid.Cols.Fixed + _unitRows + capacityRanks.Count

        '能力帯ヘッダーデータ入力
        For Each capacityRank In capacityRanks
            ' Header row 0 holds the rank key padded to three digits, so a key of 28 becomes
            ' "028".
            targetGrid(0, 5 + currRowIndexDistinct) = capacityRank.Key.ToString("000")
            ' Header row 1 holds the rank value with one or two decimals: 2.8 gives "2.8", 2.25
            ' gives "2.25" and 3 gives "3.0".
            targetGrid(1, 5 + currRowIndexDistinct) = capacityRank.Value.ToString("0.0#")
            currRowIndexDistinct += 1
        Next

        '　能力帯幅を設定前分達える画面から事前に値を算出
        Dim baseWidth = targetGrid.Width - _widthIndoorUnitsWidth
        ' Splits the width left after the fixed unit columns into 14 equal parts; for example, a
        ' width of 1000 with 300 reserved gives 50 per part.
        baseWidth = baseWidth / 14

        ' Column widths are set before the styles and data, using the width calculated above.
        SetIndoorUnitsGridWidth(targetGrid, baseWidth)

        '冷房セルスタイル
        Dim coolDataStyle = targetGrid.Styles.Add("Cool")
        coolDataStyle.BackColor = cool
        '暖房セルスタイル
        Dim heatDataStyle = targetGrid.Styles.Add("Heat")
        heatDataStyle.BackColor = heat

        '読取専用なセルスタイル
        Dim readonly1DataStyle = targetGrid.Styles.Add("ReadOnly1")
        ' ReadOnly1 (light blue) and ReadOnly2 (window colour) are the alternating backgrounds for
        ' read-only cells in even and odd blocks.
        readonly1DataStyle.BackColor = coolly
        '読取専用なセルスタイル
        Dim readonly2DataStyle = targetGrid.Styles.Add("ReadOnly2")
        readonly2DataStyle.BackColor = SystemColors.Window
        '編集セルスタイル
        Dim editableDataStyle = targetGrid.Styles.Add(_editableNumericStyle)
        editableDataStyle.BackColor = SystemColors.Window
        '数量変更時スタイル
        Dim editableValueChangeStyle = targetGrid.Styles.Add(_editableNumericValueChangeStyle)
        ' Count cells that already have connected units use this highlight colour, so they stand
        ' out from empty editable counts.
        editableValueChangeStyle.BackColor = Color.LemonChiffon

        '編集セルコントロール:数値エディタ
        Dim numericEditor As New VALVIRIO.SystemDrawing.Model.TextTools.NumericUpDownNoBeep  'Nobeepに変更
        numericEditor.Minimum = 0
        ' Limits each count cell to a value from 0 to 128.
        numericEditor.Maximum = 128
        numericEditor.TextAlign = HorizontalAlignment.Right
        numericEditor.Font = New Font("Arial", 9.0!)
        numericEditor.BorderStyle = BorderStyle.None
        ' Value changes and mouse-wheel input on the count editor are routed to these handlers for
        ' every editable count cell.
        AddHandler numericEditor.ValueChanged, AddressOf _numericUpDown_ValueChanged
        AddHandler numericEditor.MouseWheel, AddressOf Numeric_Mousewheel

        ' Both editable styles share this one editor instance, so a count cell behaves the same
        ' whether or not it is highlighted.
        editableDataStyle.Editor = numericEditor
        editableValueChangeStyle.Editor = numericEditor

        '集計項目の確認チェックボックスなし
        Dim nocheckStyle = targetGrid.Styles.Add("Nocheck")
        nocheckStyle.BackColor = coolly
        ' A String data type keeps the PMV column from drawing a checkbox; it is used in blocks
        ' where no unit is PMV-connectable.
        nocheckStyle.DataType = GetType(String)
        '集計項目の確認チェックボックスなし
        Dim nocheckStyle2 = targetGrid.Styles.Add("Nocheck2")
        nocheckStyle2.BackColor = SystemColors.Window
        nocheckStyle2.DataType = GetType(String)
        '集計項目の確認チェックボックス
        Dim checkboxStyle = targetGrid.Styles.Add("CheckBox1")
        checkboxStyle.BackColor = coolly
        ' A Boolean data type makes the grid draw the merged PMV cell as a centred checkbox.
        checkboxStyle.DataType = GetType(Boolean)
        checkboxStyle.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter
        Dim checkboxStyle2 = targetGrid.Styles.Add("CheckBox2")
        checkboxStyle2.BackColor = SystemColors.Window
        checkboxStyle2.DataType = GetType(Boolean)
        checkboxStyle2.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter

        ' Counts the blocks written in both branches, so outdoor-unit blocks continue the even and
        ' odd banding without a break.
        Dim rowIndexBackColorSwitch As Integer = 0

        Dim numericFormat As String = "0.0"
        ' SortedList.Values yields the divisions in key order, which sets the order of the blocks
        ' from top to bottom.
        For Each targetIndoorunitDivision In targetIndoorunitDivisions.Values

            If targetIndoorunitDivision.TypeEnum <> FixedIndoorUnitDivision.IndoorUnitDivisionType.OutdoorUnit Then
                Dim normalDataStyle As CellStyle = Nothing
                Dim normalDataStyle2 As CellStyle = Nothing
                Dim normalDataStyle3 As CellStyle = Nothing


                ' Even blocks take the light-blue style trio and odd blocks take the window-colour
                ' trio.
                If rowIndexBackColorSwitch Mod 2 = 0 Then
                    normalDataStyle = readonly1DataStyle
                    normalDataStyle2 = nocheckStyle
                    normalDataStyle3 = checkboxStyle
                Else
                    normalDataStyle = readonly2DataStyle
                    normalDataStyle2 = nocheckStyle2
                    normalDataStyle3 = checkboxStyle2
                End If

                Dim cell As CellRange
                cell = New CellRange()

                ' Column 1 gets one label for each of the four data rows filled below (cooling,
                ' sensible, heating and count), taken from string resources.
                For j As Integer = 0 To 3
                    cell = targetGrid.GetCellRange(currRowIndex + j, 1)        '指定行列のセル範囲オブジェクトを取得する
                    Dim value As String = ""
                    Select Case j
                        Case 0

                            value = getString("D0029F0024")

                        Case 1
                            value = getString("D0029F0025")
                        Case 2
                            value = getString("D0029F0026")
                        Case 3
                            value = getString("D0029F0027")
                    End Select
                    cell.Data = value
                    cell.Style = normalDataStyle
                Next

                ' Merges the type-name cell over the whole block, so the name appears once per
                ' block.
                cell = targetGrid.GetCellRange(currRowIndex, 2, currRowIndex + _unitRows - 1, 2)    'セル範囲オブジェクトを取得する
                targetGrid.MergedRanges.Add(cell) 'セル結合対象に追加する
                cell.Data = targetIndoorunitDivision.TypeName
                cell.Style = normalDataStyle

                cell = targetGrid.GetCellRange(currRowIndex, 3, currRowIndex + _unitRows - 1, 3)    'セル範囲オブジェクトを取得する
                targetGrid.MergedRanges.Add(cell) 'セル結合対象に追加する

                Dim imageName = targetIndoorunitDivision.ImageName
                ' Merges the image over the block with its own window-colour style, so the picture
                ' does not follow the banding.
                cell.Image = getIndoorUnitImage(imageName, 83, 70, -1)
                cell.StyleNew.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterTop
                cell.StyleNew.BackColor = SystemColors.Window
                ' The block's first row keeps the image name in its UserData.
                targetGrid.Rows(currRowIndex).UserData = imageName

                '台数カウント用( PMVアダプタ用）
                cell = targetGrid.GetCellRange(currRowIndex, 4, currRowIndex + _unitRows - 1, 4)    'セル範囲オブジェクトを取得する
                targetGrid.MergedRanges.Add(cell) 'セル結合対象に追加する
                ' The checkbox style is set first; after the units are scanned, it is replaced by
                ' the no-check style if no unit in the block can take PMV.
                cell.Style = normalDataStyle3

                ' Collects each capacity rank that has a unit in this block, stored once per rank;
                ' after the scan, rank columns missing from this list are restyled as read-only.
                Dim existMasters = New List(Of Integer)

                Dim hasPMVSubId As Boolean = False
                Dim isPMVConnect As Boolean = False

                '各能力帯の中からデータを探す
                For Each targetIndoorunit In targetIndoorunits.Values
                    ' Reference comparison, so only units whose Division is this very object are
                    ' placed in the block.
                    If targetIndoorunit.Division Is targetIndoorunitDivision Then
                        Dim j As Integer = 0
                        ' A linear search that leaves j at the position of the matching rank. With
                        ' no match, j ends equal to capacityRanks.Count; for example, with 3 ranks
                        ' it ends at 3, which is above 2, so the unit is skipped.
                        For Each capacityRank In capacityRanks
                            If capacityRank.Key = targetIndoorunit.CapacityRank Then
                                If existMasters.Contains(targetIndoorunit.CapacityRank) Then
                                    'カウントはしない
                                Else
                                    existMasters.Add(targetIndoorunit.CapacityRank)
                                End If
                                Exit For
                            End If
                            j += 1
                        Next

                        '　取得
                        If j > capacityRanks.Count - 1 Then
                            'Z表にないデータは無視
                        Else
                            ' If two units of a division share a rank, the later one overwrites
                            ' the earlier one's cells. The cooling cell's UserData holds the unit
                            ' object itself.
                            cell = targetGrid.GetCellRange(currRowIndex, 5 + j)
                            ' Capacities are converted from base units into the current display
                            ' unit and shown with one decimal, so 2.84 becomes "2.8".
                            cell.Data = _unitSet.BaseUnitToUnit(PhysicalUnitType.Capacity, targetIndoorunit.CoolCapacity).ToString(numericFormat)
                            cell.Style = coolDataStyle
                            cell.UserData = targetIndoorunit
                            cell = targetGrid.GetCellRange(currRowIndex + 1, 5 + j)
                            cell.Data = _unitSet.BaseUnitToUnit(PhysicalUnitType.Capacity, targetIndoorunit.SenesibleCapacity).ToString(numericFormat)
                            cell.Style = coolDataStyle
                            cell = targetGrid.GetCellRange(currRowIndex + 2, 5 + j)
                            ' Heating capacity depends on the active system's UseHeatMax setting.
                            cell.Data = _unitSet.BaseUnitToUnit(PhysicalUnitType.Capacity, targetIndoorunit.HeatCapacity(_document.ActiveSystem.UseHeatMax)).ToString(numericFormat)
                            cell.Style = heatDataStyle

                            cell = targetGrid.GetCellRange(currRowIndex + 3, 5 + j)

                            Dim masterIndoorUnitCount As Integer = 0

                            ' Counts the active system's indoor units whose master is this unit.
                            ' The same pass sets isPMVConnect, which is shared by the whole block,
                            ' when any of these units is PMV-connected.
                            For Each indoorUnit In _document.ActiveSystem.IndoorUnits
                                If indoorUnit.Master(False) IsNot Nothing Then
                                    ' 同じコントロールボードに使われているマスター
                                    If indoorUnit.Master(False) Is targetIndoorunit Then

                                        '各能力帯に接続している台数
                                        masterIndoorUnitCount += 1


                                        If indoorUnit.PMVConnect Then
                                            isPMVConnect = True
                                        End If
                                    End If
                                End If

                            Next

                            ' A count above zero takes the LemonChiffon style, looked up by name;
                            ' a zero count takes the plain editable style.
                            If masterIndoorUnitCount > 0 Then
                                'マスター子機ともに台数 
                                cell.Style = targetGrid.Styles(_editableNumericValueChangeStyle)
                            Else
                                '台数入れ
                                cell.Style = editableDataStyle
                            End If

                            ' The count is written as an Integer after the style is set, so the
                            ' numeric editor edits it.
                            cell.Data = masterIndoorUnitCount


                        End If


                        ' PMV connectability is checked for every unit in the division, including
                        ' units skipped because they have no rank column.
                        If targetIndoorunit.ConnectablePMV(_document.ActiveSystem.SystemDivision) Then
                            hasPMVSubId = True
                        End If
                    End If

                Next

                ' Fetches the merged PMV range again. If any unit is connectable, the checkbox
                ' shows whether any counted unit is PMV-connected; otherwise the checkbox is
                ' removed.
                cell = targetGrid.GetCellRange(currRowIndex, 4, currRowIndex + _unitRows - 1, 4)
                If hasPMVSubId Then
                    cell.Data = isPMVConnect
                Else
                    cell.Style = normalDataStyle2
                End If

                ' Rank columns with no unit in this block get the banded read-only style across
                ' all of the block's rows.
                Dim capacityRanksIndex2 As Integer = 0
                For Each capacityRank In capacityRanks
                    If existMasters.Contains(capacityRank.Key) Then

                    Else
                        cell = targetGrid.GetCellRange(currRowIndex, 5 + capacityRanksIndex2, currRowIndex + _unitRows - 1, 5 + capacityRanksIndex2)
                        cell.Style = normalDataStyle

                    End If

                    capacityRanksIndex2 += 1
                Next

                ' Moves to the next block and flips the banding for it.
                currRowIndex += _unitRows
                rowIndexBackColorSwitch += 1

            Else
                '室外機設定

                Dim targetIndoorunitDivision_catch = targetIndoorunitDivision
                ' Records whether this division's preallocated block has been used yet.
                Dim hasAddedBlock As Boolean = False

                ' Writes one block for each control board count from 2 to 4 that has at least one
                ' unit; the copied division variable is what the lambda captures. For example,
                ' units with counts 2 and 4 give two blocks: the first uses the preallocated rows
                ' and the second appends _unitRows more.
                For masterCount As Integer = 2 To 4
                    ' 指定された中分類の機種が存在するか判定します。
                    If targetIndoorunits.Any( _
                       Function(m) m.Value.Division Is targetIndoorunitDivision_catch AndAlso _
                                   m.Value.ControlBoardCount = masterCount) Then

                        '一行追加で。
                        If hasAddedBlock Then

                            ' Extra rows are appended at the end of the grid, which works because
                            ' blocks are always written in sequence from currRowIndex.
                            targetGrid.Rows.Count += _unitRows

                        Else
                            ' The first matching count reuses the rows reserved for this division.
                            hasAddedBlock = True
                        End If



                        Dim normalDataStyle As CellStyle = Nothing
                        Dim normalDataStyle2 As CellStyle = Nothing
                        Dim normalDataStyle3 As CellStyle = Nothing


                        If rowIndexBackColorSwitch Mod 2 = 0 Then
                            normalDataStyle = readonly1DataStyle
                            normalDataStyle2 = nocheckStyle
                            normalDataStyle3 = checkboxStyle
                        Else
                            normalDataStyle = readonly2DataStyle
                            normalDataStyle2 = nocheckStyle2
                            normalDataStyle3 = checkboxStyle2
                        End If

                        Dim cell As CellRange
                        cell = New CellRange()

                        For j As Integer = 0 To 3
                            cell = targetGrid.GetCellRange(currRowIndex + j, 1)        '指定行列のセル範囲オブジェクトを取得する
                            Dim value As String = ""
                            Select Case j
                                Case 0

                                    value = getString("D0029F0024")

                                Case 1
                                    value = getString("D0029F0025")
                                Case 2
                                    value = getString("D0029F0026")
                                Case 3
                                    value = getString("D0029F0027")
                            End Select
                            cell.Data = value
                            cell.Style = normalDataStyle
                        Next

                        cell = targetGrid.GetCellRange(currRowIndex, 2, currRowIndex + _unitRows - 1, 2)    'セル範囲オブジェクトを取得する
                        targetGrid.MergedRanges.Add(cell) 'セル結合対象に追加する
                        cell.Data = targetIndoorunitDivision.TypeName
                        cell.Style = normalDataStyle

                        cell = targetGrid.GetCellRange(currRowIndex, 3, currRowIndex + _unitRows - 1, 3)    'セル範囲オブジェクトを取得する
                        targetGrid.MergedRanges.Add(cell) 'セル結合対象に追加する

                        ' The image comes from the first unit with this division and control board
                        ' count; the Any check above ensures such a unit exists.
                        Dim imageName As String = ""
                        For Each targetIndoorunit In targetIndoorunits.Values
                            If targetIndoorunit.Division Is targetIndoorunitDivision_catch AndAlso _
                            targetIndoorunit.ControlBoardCount = masterCount Then
                                imageName = targetIndoorunit.ImageName
                                targetGrid.Rows(currRowIndex).UserData = targetIndoorunit.ImageName
                                Exit For
                            End If
                        Next
                        cell.Image = getIndoorUnitImage(imageName, 83, 70, -1)
                        cell.StyleNew.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterTop
                        cell.StyleNew.BackColor = SystemColors.Window

                        '台数カウント用( PMVアダプタ用）
                        cell = targetGrid.GetCellRange(currRowIndex, 4, currRowIndex + _unitRows - 1, 4)    'セル範囲オブジェクトを取得する
                        targetGrid.MergedRanges.Add(cell) 'セル結合対象に追加する
                        cell.Style = normalDataStyle3

                        ' Like the PMV flags below, this list is reset for each control-board
                        ' block, so empty rank columns and PMV state are judged per block.
                        Dim existMasters = New List(Of Integer)

                        Dim hasPMVSubId As Boolean = False
                        Dim isPMVConnect As Boolean = False

                        '各能力帯の中からデータを探す
                        For Each targetIndoorunit In targetIndoorunits.Values
                            ' Same fill as the indoor-unit branch, limited to units with this
                            ' ControlBoardCount, so each unit lands in only one block.
                            If targetIndoorunit.Division Is targetIndoorunitDivision_catch AndAlso _
                            targetIndoorunit.ControlBoardCount = masterCount Then

                                Dim j As Integer = 0
                                For Each capacityRank In capacityRanks
                                    If capacityRank.Key = targetIndoorunit.CapacityRank Then
                                        If existMasters.Contains(targetIndoorunit.CapacityRank) Then
                                            'カウントはしない
                                        Else
                                            existMasters.Add(targetIndoorunit.CapacityRank)
                                        End If
                                        Exit For
                                    End If
                                    j += 1
                                Next

                                '　取得
                                If j > capacityRanks.Count - 1 Then
                                    'Z表にないデータは無視
                                Else
                                    cell = targetGrid.GetCellRange(currRowIndex, 5 + j)
                                    cell.Data = _unitSet.BaseUnitToUnit(PhysicalUnitType.Capacity, targetIndoorunit.CoolCapacity).ToString(numericFormat)
                                    cell.Style = coolDataStyle
                                    ' Keeps the unit object on the cooling cell of its rank
                                    ' column.
                                    cell.UserData = targetIndoorunit
                                    cell = targetGrid.GetCellRange(currRowIndex + 1, 5 + j)
                                    cell.Data = _unitSet.BaseUnitToUnit(PhysicalUnitType.Capacity, targetIndoorunit.SenesibleCapacity).ToString(numericFormat)
                                    cell.Style = coolDataStyle
                                    cell = targetGrid.GetCellRange(currRowIndex + 2, 5 + j)
                                    cell.Data = _unitSet.BaseUnitToUnit(PhysicalUnitType.Capacity, targetIndoorunit.HeatCapacity(_document.ActiveSystem.UseHeatMax)).ToString(numericFormat)
                                    cell.Style = heatDataStyle

                                    cell = targetGrid.GetCellRange(currRowIndex + 3, 5 + j)

                                    Dim masterIndoorUnitCount As Integer = 0

                                    For Each indoorUnit In _document.ActiveSystem.IndoorUnits
                                        If indoorUnit.Master(False) IsNot Nothing Then
                                            ' 同じコントロールボードに使われているマスター
                                            If indoorUnit.Master(False) Is targetIndoorunit Then


                                                masterIndoorUnitCount += 1
                                                If indoorUnit.PMVConnect Then
                                                    isPMVConnect = True
                                                End If
                                            End If
                                        End If

                                    Next

                                    If masterIndoorUnitCount > 0 Then
                                        'マスター子機ともに台数 
                                        cell.Style = targetGrid.Styles(_editableNumericValueChangeStyle)
                                    Else
                                        '台数入れ
                                        cell.Style = editableDataStyle
                                    End If

                                    cell.Data = masterIndoorUnitCount

                                End If


                                ' As above, units without a rank column still count toward PMV
                                ' connectability.
                                If targetIndoorunit.ConnectablePMV(_document.ActiveSystem.SystemDivision) Then
                                    hasPMVSubId = True
                                End If

                            End If

                        Next

                        ' Applies the PMV result to this control-board block only.
                        cell = targetGrid.GetCellRange(currRowIndex, 4, currRowIndex + _unitRows - 1, 4)
                        If hasPMVSubId Then
                            cell.Data = isPMVConnect
                        Else
                            cell.Style = normalDataStyle2
                        End If

                        Dim capacityRanksIndex2 As Integer = 0
                        For Each capacityRank In capacityRanks
                            If existMasters.Contains(capacityRank.Key) Then
                            Else
                                cell = targetGrid.GetCellRange(currRowIndex, 5 + capacityRanksIndex2, currRowIndex + _unitRows - 1, 5 + capacityRanksIndex2)
                                cell.Style = normalDataStyle

                            End If

                            capacityRanksIndex2 += 1
                        Next

                        ' Advances past the block just written so the next control board count, or
                        ' the next division, starts below it.
                        currRowIndex += _unitRows
                        rowIndexBackColorSwitch += 1

                    End If

                Next

                ' If no unit had a control board count from 2 to 4, the division's preallocated
                ' block is removed from the end. For example, 3 divisions with 4 rows each
                ' preallocate 12 rows, and removing one block leaves 8. currRowIndex was not
                ' advanced, so later divisions still fill the rows in order.
                If Not hasAddedBlock Then
                    targetGrid.Rows.Count -= _unitRows
                End If

            End If

        Next

    End Sub

#End Region
End Class
