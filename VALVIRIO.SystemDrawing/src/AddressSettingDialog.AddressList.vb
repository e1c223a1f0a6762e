' Builds and displays the address-setting grid of a controller dialog. makeControllerAddressList
' walks _controllerAddressItems and refreshes each linked indoor unit, leak detector, ventilator
' or ERV kit. It copies the device's group address and parent number back onto the item, and
' records one addresData row for each device that the current _controllerType accepts. DataList
' exposes those rows and builds them on first read. ReadAddresses groups the rows into sorted
' lists keyed by system tab index, passes them to AddRow in order, sorts the grid and numbers
' column 0. RegistCellStyles must run before any cell uses the style names, because
' InitializeFirstActiveCell finds the first editable cell by those names and by the not-input back
' color.
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.Common
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class AddressSettingDialog
    Inherits DialogBase
    Implements IAddressSettingDialog

    '추가한 모니터포인트가  UnitGroup멤버 일때 GroupControlStats(Total head exchange(ALL) : 2의
    '설정 제어를 한다.   LC인 경우 무시된다

    Private Sub setGroupInfo(ByRef indoorUnit As VALVIRIO.SystemDrawing.Model.IndoorUnit)


        ' The group address is the numeric value of the GroupControl enum written as text, so for
        ' an indoor unit it always parses as an integer. The H-type controller filter in
        ' makeControllerAddressList relies on this value.
        indoorUnit.Address.GroupAddress = CInt(indoorUnit.GroupControl).ToString()
        If indoorUnit.GroupControl = VALVIRIO.SystemDrawing.Model.GlobalModule.GroupControlStats.GroupsTotalHeatEx Then
            ' This runs only for total heat exchange group control. Members of the same named
            ' group are fetched, and the first one in single mode becomes the parent. If none is
            ' in single mode, ParentIndoorUnitNumber keeps whatever value it had.
            Dim unitGroupMebers = indoorUnit.TubingSystem.Document.IndoorUnitGroups.GetIndoorUnitList(indoorUnit.GroupName, 0)
            Dim singleModeUnitMembers = (From item In unitGroupMebers Where item.GroupControl = VALVIRIO.SystemDrawing.Model.GlobalModule.GroupControlStats.SingleMode)
            If singleModeUnitMembers.Any Then
                Dim iu As VALVIRIO.SystemDrawing.Model.IndoorUnit = singleModeUnitMembers.First
                ' The parent number is the member's system name, a hyphen and its order; for
                ' example, system "A" with order 3 gives "A-3".
                indoorUnit.Address.ParentIndoorUnitNumber = iu.TubingSystem.SystemName + "-" + iu.Order.ToString()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the width the grid needs: the sum of all column widths, plus 18 when a vertical
    ''' scroll bar is shown, plus a constant 40. For columns of 100, 80 and 60 with a scroll bar,
    ''' the result is 240 + 18 + 40 = 298.
    ''' </summary>
    Private Function getGridWidth() As Integer
        Dim retVal As Integer = 0
        For Each col As C1.Win.C1FlexGrid.Column In _mainGrid.Cols
            retVal += col.Width
        Next col

        ' ScrollBarsVisible is a flag value, so the bitwise And tests the vertical bit alone, and
        ' a grid showing both bars still counts.
        If (_mainGrid.ScrollBarsVisible And ScrollBars.Vertical) = ScrollBars.Vertical Then
            retVal += 18
        End If

        retVal += 40

        Return retVal

    End Function


    ''' <summary>
    ''' Rebuilds _dataList and _addedIu from _controllerAddressItems. Each item is dispatched on its
    ''' linked object type, and inside that branch the controller type decides whether a row is
    ''' added; Continue For drops the item entirely. Item address fields are overwritten from the
    ''' refreshed device, so this must run before the grid reads those items.
    ''' </summary>
    Protected Sub makeControllerAddressList()
        If (Me._dataList Is Nothing) Then
            Me._dataList = New System.Collections.Generic.List(Of addresData)
        End If
        If (Me._addedIu Is Nothing) Then
            Me._addedIu = New System.Collections.Generic.List(Of VALVIRIO.SystemDrawing.Model.IndoorUnit)
        End If

        ' Clearing instead of reallocating lets repeated calls rebuild from scratch while keeping
        ' the same list instances that DataList hands out.
        Me._dataList.Clear()
        Me._addedIu.Clear()
        ' A negative value means the number has not been computed yet. The first leak detector row
        ' seeds it from the indoor units, and later rows count upward from it.
        Dim maxLeakDetectorUnitNo As Integer = -1

        For Each adrs In Me._controllerAddressItems
            If adrs.LinkedObjectType = VALVIRIO.SystemDrawing.Model.ObjectTypeKeys.室内機 Then
                Dim iu As VALVIRIO.SystemDrawing.Model.IndoorUnit = CType(adrs.LinkedObject, VALVIRIO.SystemDrawing.Model.IndoorUnit)

                ' AndAlso binds tighter than OrElse, so an item is skipped when it has no tubing
                ' system, or when its system is LC and its group control is total heat exchange.
                ' LC units under any other group control still get a row.
                If (iu.TubingSystem Is Nothing) OrElse (iu.TubingSystem.IsLC = True) AndAlso (iu.GroupControl = VALVIRIO.SystemDrawing.Model.GlobalModule.GroupControlStats.GroupsTotalHeatEx) Then
                    ' 系統が無いものやグループに所属する排気熱交、給気熱交が含まれるので除外する。
                Else
                    ' The refresh comes first so that setGroupInfo and the copies below work from
                    ' current address data.
                    iu.RefreshAddresses()
                    setGroupInfo(iu)
                    adrs.GroupAddress = iu.Address.GroupAddress
                    adrs.ParentIndoorUnitNumber = iu.Address.ParentIndoorUnitNumber

                    ' For the five V-type controllers nothing happens here, and the row is added
                    ' by the block after End Select. The three H-type controllers add their row
                    ' inside the case, so the later block finds the unit in _addedIu and adds
                    ' nothing more. Either way, an accepted indoor unit yields one row.
                    Select Case Me._controllerType
                        Case ControllerTypeKeys.TCC_LINK_C, _
                                 ControllerTypeKeys.PACKAGE_AIR_CONDITIONER, _
                                 ControllerTypeKeys.SHP_V, _
                                 ControllerTypeKeys.AHP_V, _
                                 ControllerTypeKeys.HHP_V
                            ' HRV以外のコントローラーの場合は、室内機種的にユニット名、熱交両方に同じアドレスを設定する。
                        Case ControllerTypeKeys.SHP_H, _
                                 ControllerTypeKeys.HHP_H, _
                                 ControllerTypeKeys.AHP_H
                            ' G1,AHP-G系の場合
                            ' 2017/10/26 マルチ屋外機、HRVも　機能を含め熱交にも設定するように変更
                            Dim groupAddress As Integer = -1
                            ' Because the group address came from setGroupInfo, only units whose
                            ' group control value is 0 or 1 survive; a value of 2, for example,
                            ' skips the unit. A value that fails to parse is kept.
                            If Integer.TryParse(adrs.GroupAddress, groupAddress) Then
                                If Not groupAddress = 0 AndAlso Not groupAddress = 1 Then
                                    Continue For
                                End If
                            End If

                            ' _addedIu guards against the same indoor unit appearing in several
                            ' address items, so only the first such item yields a row.
                            If Me._addedIu.Contains(iu) Then
                                Continue For
                            End If

                            Dim heatExRowData As addresData = New addresData
                            ' The row kind follows the master data: a total heat exchange model
                            ' becomes a heat-exchange row, and anything else becomes a unit row.
                            ' ReadAddresses sorts the two kinds into separate lists.
                            If iu.Master(False).IsTotalHeadExchangeUnit Then
                                heatExRowData.IsHeatEx = True
                            Else
                                heatExRowData.IsUnit = True
                            End If

                            heatExRowData.系統タブインデックス = iu.TubingSystem.IndexOf
                            heatExRowData.室内ユニット番号 = iu.Order
                            heatExRowData.アドレスアイテム = adrs

                            Me._dataList.Add(heatExRowData)
                            Me._addedIu.Add(iu)
                        ' Controller types outside the eight listed get no row for this indoor
                        ' unit.
                        Case Else
                            Continue For
                    End Select

                    ' Only the V-type cases reach this block with a unit not yet added. It repeats
                    ' the row construction of the H-type case.
                    If (Me._addedIu.Contains(iu) = False) Then
                        Dim indoorUnitRowData As addresData = New addresData
                        If iu.Master(False).IsTotalHeadExchangeUnit Then
                            indoorUnitRowData.IsHeatEx = True
                        Else
                            indoorUnitRowData.IsUnit = True
                        End If

                        indoorUnitRowData.系統タブインデックス = iu.TubingSystem.IndexOf
                        indoorUnitRowData.室内ユニット番号 = iu.Order
                        indoorUnitRowData.アドレスアイテム = adrs
                        Me._dataList.Add(indoorUnitRowData)
                        Me._addedIu.Add(iu)
                    End If
                End If


            ElseIf adrs.LinkedObjectType = VALVIRIO.SystemDrawing.Model.ObjectTypeKeys.LeakDetectorIF Then
                Dim ld As VALVIRIO.SystemDrawing.Model.LeakDetectorIF = CType(adrs.LinkedObject, VALVIRIO.SystemDrawing.Model.LeakDetectorIF)
                ld.RefreshAddresses()
                ' Leak detector rows are added for all eight known controller types and marked as
                ' unit rows, so ReadAddresses sorts them among the indoor units of their system.
                ' Other controller types add nothing, although the detector has already been
                ' refreshed.
                Select Case Me._controllerType
                    Case ControllerTypeKeys.TCC_LINK_C, _
                             ControllerTypeKeys.PACKAGE_AIR_CONDITIONER, _
                             ControllerTypeKeys.SHP_V, _
                             ControllerTypeKeys.AHP_V, _
                             ControllerTypeKeys.HHP_V, _
                             ControllerTypeKeys.SHP_H, _
                             ControllerTypeKeys.HHP_H, _
                             ControllerTypeKeys.AHP_H
                        Dim leakDetectorRowData As addresData = New addresData
                        leakDetectorRowData.IsUnit = True
                        leakDetectorRowData.系統タブインデックス = ld.TubingSystem.IndexOf

                        ' For example, if the highest indoor unit line number is 3, the first
                        ' detector gets 4 and the next gets 5. Max over the nullable results is
                        ' Nothing when no indoor unit items exist, and GetValueOrDefault turns
                        ' that into 0, so numbering then starts at 1.
                        If maxLeakDetectorUnitNo < 0 Then
                            maxLeakDetectorUnitNo = (From item In Me._controllerAddressItems Where item.LinkedObjectType = VALVIRIO.SystemDrawing.Model.ObjectTypeKeys.室内機).Max(AddressOf VALVIRIO.SystemDrawing.Model.ControllerAddressItem.GetLineNumber).GetValueOrDefault()
                        End If

                        maxLeakDetectorUnitNo = maxLeakDetectorUnitNo + 1
                        leakDetectorRowData.室内ユニット番号 = maxLeakDetectorUnitNo

                        leakDetectorRowData.アドレスアイテム = adrs
                        Me._dataList.Add(leakDetectorRowData)
                End Select
            ElseIf adrs.LinkedObjectType = VALVIRIO.SystemDrawing.Model.ObjectTypeKeys.全熱交換ユニット Then
                ' Ventilators get no _addedIu check, so each ventilator address item that passes
                ' the controller filter yields its own heat-exchange row.
                Dim vent As VALVIRIO.SystemDrawing.Model.Ventilator = CType(adrs.LinkedObject, VALVIRIO.SystemDrawing.Model.Ventilator)
                vent.RefreshAddresses()
                ' The copy happens before the filter below, which reads adrs.GroupAddress and so
                ' tests the ventilator's refreshed value.
                adrs.GroupAddress = vent.Address.GroupAddress
                adrs.ParentIndoorUnitNumber = vent.Address.ParentIndoorUnitNumber

                ' H-type controllers keep a ventilator only when its group address is 0, 1 or not
                ' an integer. V-type controllers keep it unconditionally, and other controller
                ' types add no row.
                Select Case Me._controllerType
                    Case ControllerTypeKeys.SHP_H, _
                             ControllerTypeKeys.HHP_H, _
                             ControllerTypeKeys.AHP_H
                        'G1,AHP-G系の場合
                        '2017/10/26 AHP-G系のみだったが、マルチ、HRVも同じなので判断を追加
                        Dim groupAddress As Integer = -1
                        If Integer.TryParse(adrs.GroupAddress, groupAddress) Then
                            If Not groupAddress = 0 AndAlso Not groupAddress = 1 Then
                                Continue For  ' 制御機能がサーモ、食温個別制御以外の全熱交は設定しない
                            End If
                        End If

                        Dim heatExRowData As addresData = New addresData
                        heatExRowData.IsHeatEx = True
                        heatExRowData.系統タブインデックス = vent.OwnerCollection.TubingSystem.IndexOf
                        ' The ventilator's Key fills the unit-number field, which ReadAddresses
                        ' combines with LINE_No into the sort key.
                        heatExRowData.室内ユニット番号 = vent.Key
                        heatExRowData.アドレスアイテム = adrs
                        Me._dataList.Add(heatExRowData)

                    Case ControllerTypeKeys.TCC_LINK_C, _
                             ControllerTypeKeys.PACKAGE_AIR_CONDITIONER, _
                             ControllerTypeKeys.SHP_V, _
                             ControllerTypeKeys.AHP_V, _
                             ControllerTypeKeys.HHP_V
                        Dim heatExRowData As addresData = New addresData
                        heatExRowData.IsHeatEx = True
                        heatExRowData.系統タブインデックス = vent.OwnerCollection.TubingSystem.IndexOf
                        heatExRowData.室内ユニット番号 = vent.Key
                        heatExRowData.アドレスアイテム = adrs
                        Me._dataList.Add(heatExRowData)

                End Select
            ElseIf adrs.LinkedObjectType = VALVIRIO.SystemDrawing.Model.ObjectTypeKeys.ERVKit Then
                ' ERV kits follow the same rules as ventilators. The address is copied back after
                ' refresh, H-type controllers apply the group address 0 or 1 filter, V-type
                ' controllers apply none, and each item yields one heat-exchange row with Key as
                ' its unit number.
                Dim ervkit = CType(adrs.LinkedObject, VALVIRIO.SystemDrawing.Model.ERVKit)
                ervkit.RefreshAddresses()
                adrs.GroupAddress = ervkit.Address.GroupAddress
                adrs.ParentIndoorUnitNumber = ervkit.Address.ParentIndoorUnitNumber

                Select Case Me._controllerType
                    Case ControllerTypeKeys.SHP_H, _
                             ControllerTypeKeys.HHP_H, _
                             ControllerTypeKeys.AHP_H
                        'G1,AHP-G系の場合
                        '2017/10/26 AHP-G系のみだったが、マルチ、HRVも同じなので判断を追加
                        Dim groupAddress As Integer = -1
                        If Integer.TryParse(adrs.GroupAddress, groupAddress) Then
                            If Not groupAddress = 0 AndAlso Not groupAddress = 1 Then
                                Continue For  ' 制御機能がサーモ、食温個別制御以外の全熱交は設定しない
                            End If
                        End If

                        Dim heatExRowData As addresData = New addresData
                        heatExRowData.IsHeatEx = True
                        heatExRowData.系統タブインデックス = ervkit.OwnerCollection.TubingSystem.IndexOf
                        heatExRowData.室内ユニット番号 = ervkit.Key
                        heatExRowData.アドレスアイテム = adrs
                        Me._dataList.Add(heatExRowData)

                    Case ControllerTypeKeys.TCC_LINK_C, _
                             ControllerTypeKeys.PACKAGE_AIR_CONDITIONER, _
                             ControllerTypeKeys.SHP_V, _
                             ControllerTypeKeys.AHP_V, _
                             ControllerTypeKeys.HHP_V
                        Dim heatExRowData As addresData = New addresData
                        heatExRowData.IsHeatEx = True
                        heatExRowData.系統タブインデックス = ervkit.OwnerCollection.TubingSystem.IndexOf
                        heatExRowData.室内ユニット番号 = ervkit.Key
                        heatExRowData.アドレスアイテム = adrs
                        Me._dataList.Add(heatExRowData)

                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' アドレス設定情報(室内機)のリスト
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DataList() As System.Collections.Generic.List(Of addresData)
        Get
            ' Builds the rows on first access only. Once built, later reads return the same list
            ' even if the address items change, so a caller that needs a rebuild must call
            ' makeControllerAddressList itself.
            If _dataList Is Nothing Then
                makeControllerAddressList()
            End If
            Return _dataList
        End Get
    End Property

    ''' <summary>
    ''' Registers the six named styles the grid uses. Both not-enabled styles and both child styles
    ''' share _canNotInputCellColor as their back color, which is what InitializeFirstActiveCell
    ''' checks. The child styles also draw dark gray text.
    ''' </summary>
    Protected Sub RegistCellStyles()

        Dim canNotInputStyle As C1.Win.C1FlexGrid.CellStyle
        canNotInputStyle = _mainGrid.Styles.Add(CellStyleNames.NotEnabled)
        canNotInputStyle.BackColor = Me._canNotInputCellColor
        canNotInputStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

        Dim canNotInputAlighRightStyle As C1.Win.C1FlexGrid.CellStyle
        canNotInputAlighRightStyle = _mainGrid.Styles.Add(CellStyleNames.NotEnabledAlignRight)
        canNotInputAlighRightStyle.BackColor = Me._canNotInputCellColor
        canNotInputAlighRightStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

        Dim inputNumberStyle As C1.Win.C1FlexGrid.CellStyle
        inputNumberStyle = _mainGrid.Styles.Add(CellStyleNames.EnabledNumeric)
        inputNumberStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

        Dim inputStringtyle As C1.Win.C1FlexGrid.CellStyle
        inputStringtyle = _mainGrid.Styles.Add(CellStyleNames.EnabledString)
        inputStringtyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

        Dim childCellStyleAlignLeft As C1.Win.C1FlexGrid.CellStyle
        childCellStyleAlignLeft = _mainGrid.Styles.Add(CellStyleNames.ChildCellAlignLeft)
        childCellStyleAlignLeft.ForeColor = Color.DarkGray
        childCellStyleAlignLeft.BackColor = Me._canNotInputCellColor
        childCellStyleAlignLeft.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

        Dim childCellStyleAlignRight As C1.Win.C1FlexGrid.CellStyle
        childCellStyleAlignRight = _mainGrid.Styles.Add(CellStyleNames.ChildCellAlignRight)
        childCellStyleAlignRight.ForeColor = Color.DarkGray
        childCellStyleAlignRight.BackColor = Me._canNotInputCellColor
        childCellStyleAlignRight.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

    End Sub

    ''' <summary>
    ''' Places the cursor on the first editable cell, scanning row by row and then column by column
    ''' past the fixed ones. A cell is skipped when its column disallows editing, its style has one
    ''' of the two not-enabled names, or its back color equals the not-input color, which also
    ''' covers the child styles. If no cell qualifies, Row and Col stay as they were.
    ''' </summary>
    Protected Sub InitializeFirstActiveCell()
        For r As Integer = _mainGrid.Rows.Fixed To _mainGrid.Rows.Count - 1
            For c As Integer = _mainGrid.Cols.Fixed To _mainGrid.Cols.Count - 1

                If _mainGrid.Cols(c).AllowEditing = False Then
                    Continue For
                End If

                If _mainGrid.GetCellStyle(r, c) IsNot Nothing Then
                    If _mainGrid.GetCellStyle(r, c).Name = AddressSettingDialog.CellStyleNames.NotEnabled OrElse _
                     _mainGrid.GetCellStyle(r, c).Name = AddressSettingDialog.CellStyleNames.NotEnabledAlignRight Then
                        Continue For
                    End If
                End If

                If _mainGrid.GetCellStyle(r, c) IsNot Nothing Then
                    If _mainGrid.GetCellStyle(r, c).BackColor = Me._canNotInputCellColor Then
                        Continue For
                    End If
                End If

                ' Row and then Col are set and the method returns at once, so only the first match
                ' in reading order is selected.
                _mainGrid.Row = r
                _mainGrid.Col = c
                Exit Sub

            Next c
        Next r

    End Sub

    ''' <summary>
    ''' Reloads the grid from DataList. Rows are added in four passes, in this order: unit rows,
    ''' heat-exchange rows, TCC-Link rows and general interface rows, each grouped by ascending
    ''' system tab index. The whole grid is then sorted on column 1 and column 0 is renumbered.
    ''' </summary>
    Protected Sub ReadAddresses()
        _loading = True
        Me._mainGrid.BeginUpdate()
        ' Setting the count to 1 discards every data row from a previous load and keeps only the
        ' header.
        Me._mainGrid.Rows.Count = 1
        Me._mainGrid.Rows.Fixed = 1
        Me._mainGrid.Rows(0).HeightDisplay *= 2
        Me._mainGrid.Cols.Count = Me._cols.Count

        ' With no rows, a single empty row is added and the OK and automatic addressing buttons
        ' are disabled, so nothing can be committed. The method returns before any sorting.
        If Me.DataList.Count = 0 Then
            AddRow(Nothing, False)
            _okButton.Enabled = False
            _autoAddressButton.Enabled = False
            Me._mainGrid.EndUpdate()
            Exit Sub
        End If


        ' The outer key is the system tab index and the inner key is line*1000 plus the unit
        ' number, so both SortedLists keep systems and units in ascending order without a separate
        ' sort.
        Dim sortedAddressForUnit As System.Collections.Generic.SortedList(Of Integer, System.Collections.Generic.SortedList(Of Integer, VALVIRIO.SystemDrawing.Model.ControllerAddressItem)) = New System.Collections.Generic.SortedList(Of Integer, System.Collections.Generic.SortedList(Of Integer, VALVIRIO.SystemDrawing.Model.ControllerAddressItem))
        Dim sortedAddressForEx As System.Collections.Generic.SortedList(Of Integer, System.Collections.Generic.SortedList(Of Integer, VALVIRIO.SystemDrawing.Model.ControllerAddressItem)) = New System.Collections.Generic.SortedList(Of Integer, System.Collections.Generic.SortedList(Of Integer, VALVIRIO.SystemDrawing.Model.ControllerAddressItem))

        Dim sortedLeakDetector As System.Collections.Generic.SortedList(Of Integer, System.Collections.Generic.SortedList(Of String, VALVIRIO.SystemDrawing.Model.ControllerAddressItem)) = New System.Collections.Generic.SortedList(Of Integer, System.Collections.Generic.SortedList(Of String, VALVIRIO.SystemDrawing.Model.ControllerAddressItem))
        Dim sortedGenIF As System.Collections.Generic.SortedList(Of Integer, System.Collections.Generic.SortedList(Of String, VALVIRIO.SystemDrawing.Model.ControllerAddressItem)) = New System.Collections.Generic.SortedList(Of Integer, System.Collections.Generic.SortedList(Of String, VALVIRIO.SystemDrawing.Model.ControllerAddressItem))

        For Each rowData In Me._dataList
            Dim line As Integer = 0
            If Not Integer.TryParse(rowData.アドレスアイテム.LINE_No, line) Then
                line = 0
            End If
            line = line * 1000

            If rowData.IsUnit Then
                If Not sortedAddressForUnit.ContainsKey(rowData.系統タブインデックス) Then
                    sortedAddressForUnit.Add(rowData.系統タブインデックス, New System.Collections.Generic.SortedList(Of Integer, VALVIRIO.SystemDrawing.Model.ControllerAddressItem))
                End If
                ' When two rows share a system and key, the first one is kept and the later one is
                ' dropped.
                If Not sortedAddressForUnit(rowData.系統タブインデックス).ContainsKey(line + rowData.室内ユニット番号) Then
                    sortedAddressForUnit(rowData.系統タブインデックス).Add(line + rowData.室内ユニット番号, rowData.アドレスアイテム)
                End If
            End If

            If rowData.IsHeatEx Then
                If Not sortedAddressForEx.ContainsKey(rowData.系統タブインデックス) Then
                    sortedAddressForEx.Add(rowData.系統タブインデックス, New System.Collections.Generic.SortedList(Of Integer, VALVIRIO.SystemDrawing.Model.ControllerAddressItem))
                End If
                If Not sortedAddressForEx(rowData.系統タブインデックス).ContainsKey(line + rowData.室内ユニット番号) Then
                    sortedAddressForEx(rowData.系統タブインデックス).Add(line + rowData.室内ユニット番号, rowData.アドレスアイテム)
                End If
            End If
        Next


        '漏洩検知器IO、T-CCLinkのアドレスリストを作成
        Dim detectorNo As Integer = 1
        ' TCC-Link rows are keyed by device name plus a running counter. The counter is shared
        ' across all systems and advances only when a new key is inserted. The keys compare as
        ' strings, so a name followed by "10" orders before the same name followed by "2".
        For Each rowData In Me._dataList
            If rowData.IsTCCLink Then
                If Not sortedLeakDetector.ContainsKey(rowData.系統タブインデックス) Then
                    sortedLeakDetector.Add(rowData.系統タブインデックス, New System.Collections.Generic.SortedList(Of String, VALVIRIO.SystemDrawing.Model.ControllerAddressItem))
                End If

                Dim key = rowData.機器名称 + detectorNo.ToString
                If Not sortedLeakDetector(rowData.系統タブインデックス).ContainsKey(key) Then
                    sortedLeakDetector(rowData.系統タブインデックス).Add(key, rowData.アドレスアイテム)
                    detectorNo = detectorNo + 1
                End If
            End If
        Next

        '空調用汎用三線式通信アダプタのアドレスリストを作成
        detectorNo = 1
        ' General interface rows use the same keying scheme, with the counter restarted at 1.
        For Each rowData In Me._dataList
            If rowData.IsGenIF Then
                If Not sortedGenIF.ContainsKey(rowData.系統タブインデックス) Then
                    sortedGenIF.Add(rowData.系統タブインデックス, New System.Collections.Generic.SortedList(Of String, VALVIRIO.SystemDrawing.Model.ControllerAddressItem))
                End If

                Dim key = rowData.機器名称 + detectorNo.ToString
                If Not sortedGenIF(rowData.系統タブインデックス).ContainsKey(key) Then
                    sortedGenIF(rowData.系統タブインデックス).Add(key, rowData.アドレスアイテム)
                    detectorNo = detectorNo + 1
                End If
            End If
        Next

        For Each systemIndoorUnitDic In sortedAddressForUnit.Values
            For Each controllerAddressItem In systemIndoorUnitDic.Values
                Me.AddRow(controllerAddressItem, False)
            Next
        Next

        For Each systemHeatExDic In sortedAddressForEx.Values
            For Each controllerAddressItem In systemHeatExDic.Values
                Me.AddRow(controllerAddressItem, False)
            Next
        Next

        For Each systemLeakDictionary In sortedLeakDetector.Values
            For Each leakDetector In systemLeakDictionary.Values
                ' The second AddRow argument is True only for TCC-Link items whose linked object
                ' is an indoor unit; every other pass passes False.
                Me.AddRow(leakDetector, leakDetector.LinkedObjectType = Model.ObjectTypeKeys.室内機)
            Next
        Next

        For Each systemGenIFDictionary In sortedGenIF.Values
            For Each generalIF In systemGenIFDictionary.Values
                Me.AddRow(generalIF, False)
            Next
        Next

        ' The final row order comes from this ascending sort on column 1, after which the sort
        ' marker is hidden.
        Me._mainGrid.Sort(C1.Win.C1FlexGrid.SortFlags.Ascending, 1)
        Me._mainGrid.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        ' Column 0 gets a running number from 1 to n in the sorted order, starting after the
        ' single fixed header row.
        For i = 1 To Me._mainGrid.Rows.Count - 1
            Me._mainGrid(i, 0) = i
        Next


        ' EndUpdate pairs with the BeginUpdate at the start, so the grid repaints once, and
        ' _loading is cleared only after all rows exist.
        Me._mainGrid.EndUpdate()
        _loading = False

    End Sub

End Class
