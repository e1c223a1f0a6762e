' Moves room data between Room objects and the rooms grid on the property dialog's room tab, and
' both routines return at once when that tab page is not in the tab control. LoadRooms rebuilds
' every grid row from _activeRooms, converting base-unit values to display units, setting the
' editor limits and label texts for the temperature columns, and restoring the previous cell
' position and sort. It stores each row's Room as user data on column 33. SaveRooms reads that
' user data back, so it depends on LoadRooms having built the rows. SaveRooms writes the converted
' values into the rooms, and unless only the active copy is wanted, it also aligns the active
' system's room collection with _activeRooms, pushes room conditions and loads to the indoor
' units, and recalculates the system.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports C1.Win.C1FlexGrid
Imports OBDALIA.Win.Dialog

Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "部屋"

    ''' <summary>
    ''' Clears the grid down to its fixed rows and adds one row per room in _activeRooms. While the
    ''' editor limits are changed, _dataLoading is held True, and it is then restored to the value
    ''' it had before.
    ''' </summary>
    Private Sub LoadRooms()

        If Not Me._propertyTab.TabPages.Contains(Me._roomTabPage) Then Return

        ' Row, column and sort column are read before the rows are cleared, because clearing and
        ' re-adding rows loses them; they are reapplied after the loop.
        Dim row As Integer = Me._roomsGrid.Row
        Dim column As Integer = Me._roomsGrid.Col
        Dim sorted As C1.Win.C1FlexGrid.Column = Me._roomsGrid.SortColumn
        Me._roomsGrid.Rows.Count = Me._roomsGrid.Rows.Fixed
        ' Column 3 holds the integer floor key, and the DataMap shows the matching floor name. A
        ' repeated floor key in _activefloors would make Dictionary.Add throw.
        Dim dicFloors As New Dictionary(Of Integer, String)
        For Each floor As Floor In Me._activefloors
            dicFloors.Add(floor.Key, floor.FloorName)
        Next
        Me._roomsGrid.Cols(3).DataType = GetType(Integer)
        Me._roomsGrid.Cols(3).DataMap = dicFloors

        '全居室設定を解除
        Me._allFreshDivision = Nothing

        ' TryCast yields Nothing when a style's editor is not a NumericUpDown, and the matching
        ' limit block below is then skipped.
        Dim coolingWBEditor As NumericUpDown = TryCast(Me._roomsGrid.Styles("CoolingWB").Editor, NumericUpDown)
        Dim heatingDBEditor As NumericUpDown = TryCast(Me._roomsGrid.Styles("HeatingDB").Editor, NumericUpDown)

        Dim beforeLoadignFlag As Boolean = Me._dataLoading
        Me._dataLoading = True

        '居室タブの設定データ値入力ボックスの上限下限値を元に戻す 
        Me.roomTabCoolingWBMinMaxReset()
        Me.roomTabCoolingDBMinMaxReset()
        Me.roomTabHeatingDBMinMaxReset()

        ' 居室タブの基本設定データ値入力ボックスの上限下限を促す
        If Me._hAmbient AndAlso Me._hAmbientDivision IsNot Nothing Then
            Dim range As NumericRange = New NumericRange
            ' The WB editor's limits come from GetHAWBTempRange for the active system and
            ' division, and they are applied only when the range reports Result. Otherwise the
            ' limits keep the values the reset calls just set.
            If coolingWBEditor IsNot Nothing Then
                Me._roomsGrid.Col = 5
                range = Me.GetHAWBTempRange(Me._activeSystem, Me.GetSystemDivision)

                If range.Result Then
                    coolingWBEditor.Minimum = range.Min
                    coolingWBEditor.Maximum = range.Max
                End If

                ' The label's first text holds the placeholders $1 and $2. It is saved as the
                ' template only while $1 is still found at an index above zero, so later loads
                ' substitute into the saved template and not into already-filled text. For
                ' example, "range $1 to $2" with limits 10 and 25 becomes "range 10 to 25".
                If Me._intakeWBLabel.Text.IndexOf("$1") > 0 Then
                    Me._intakeWBLabelFormat = Me._intakeWBLabel.Text
                End If
                Me._intakeWBLabel.Text = Me._intakeWBLabelFormat.Replace("$1", coolingWBEditor.Minimum)
                Me._intakeWBLabel.Text = Me._intakeWBLabel.Text.Replace("$2", coolingWBEditor.Maximum)
            End If

            ' Same steps as the WB block, for the heating DB editor, its range function and its
            ' label.
            If heatingDBEditor IsNot Nothing Then
                Me._roomsGrid.Col = 7
                range = Me.GetHADBTempRange(Me._activeSystem, Me.GetSystemDivision)

                If range.Result Then
                    heatingDBEditor.Minimum = range.Min
                    heatingDBEditor.Maximum = range.Max
                End If

                If Me._intakeDBLabel.Text.IndexOf("$1") > 0 Then
                    Me._intakeDBLabelFormat = Me._intakeDBLabel.Text
                End If
                Me._intakeDBLabel.Text = Me._intakeDBLabelFormat.Replace("$1", heatingDBEditor.Minimum)
                Me._intakeDBLabel.Text = Me._intakeDBLabel.Text.Replace("$2", heatingDBEditor.Maximum)
            End If
        End If

        ' Column 2 is made current again before _dataLoading is restored, so this column change
        ' also happens while loading is flagged.
        Me._roomsGrid.Col = 2
        Me._dataLoading = beforeLoadignFlag

        '居室タブの室内温度設定のラベルを温度設定にする(AFAからの切り替えを考慮)
        For Each tempLabel As System.Windows.Forms.Label In Me._normalTempLabels
            tempLabel.Visible = True
        Next
        For Each tempLabel As System.Windows.Forms.Label In Me._afaTempLabels
            tempLabel.Visible = False
        Next

        ' Area column: a whole-number format when _isR32VRF, two decimals otherwise.
        Me._roomsGrid.Cols(12).Format = If(_isR32VRF, "0", "0.00")

        For Each room As Room In Me._activeRooms
            With Me._roomsGrid
                .Rows.Add()
                Dim r As Integer = .Rows.Count - 1
                .Item(r, 2) = room.RoomName
                If room.Floor IsNot Nothing Then
                    .Item(r, 3) = room.Floor.Key
                End If

                .Item(r, 4) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, room.CoolDB)           '室内側TI(冷房)[DB]
                .Item(r, 5) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, room.CoolWB)           '室内側TI(冷房)[WB]
                .Item(r, 6) = room.CoolRH                                                                         '室内側TI(冷房)[%]
                .Item(r, 7) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, room.HeatDB)           '室内側TI(暖房)[DB]

                .Item(r, 8) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, room.AFACDB)           '入口湿球[DB]
                .Item(r, 9) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, room.AFACWB)           '入口湿球[WB]

                ' When the stored AFAHDB is 0 and a calculator exists, the RH column shows a value
                ' computed from AFACDB and AFACWB instead of the stored AFARH.
                If room.AFAHDB = 0 AndAlso Not Me._calcTemp Is Nothing Then
                    Dim rh As Decimal = Me._calcTemp.CalcRH(room.AFACDB, room.AFACWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
                    .Item(r, 10) = rh
                Else
                    .Item(r, 10) = room.AFARH         '室内相対湿度
                End If

                .Item(r, 11) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, room.AFAHDB)          '入口乾球[DB]

                ' Each area cell gets its own style and a new editor. Both are colored red on
                ' white when FsSvLengthError is set, and black on white otherwise, so the cell
                ' keeps its colors while it is being edited.
                Dim cell As CellRange = .GetCellRange(r, 12)
                Dim editor As TextTools.NumericUpDownNoBeep = Me.MakeAreaNumEditor()

                If room.FsSvLengthError Then
                    cell.StyleNew.BackColor = Color.Red
                    cell.StyleNew.ForeColor = Color.White
                    editor.BackColor = Color.Red
                    editor.ForeColor = Color.White
                Else
                    cell.StyleNew.BackColor = Color.White
                    cell.StyleNew.ForeColor = Color.Black
                    editor.BackColor = Color.White
                    editor.ForeColor = Color.Black
                End If
                cell.StyleNew.Editor = editor

                .Item(r, 12) = GetUnitArea(room.Area)
                ' The volume cell is written with _dataLoading forced True, and the previous value
                ' is put back right after.
                Dim loadData As Boolean = Me._dataLoading
                Me._dataLoading = True
                .Item(r, 14) = GetUnitVolume(room.Volume)

                Me._dataLoading = loadData
                ' A value kept in _tabChangedRoomCool for this room, other than -1, takes priority
                ' over the room's stored load, which is otherwise formatted from base capacity
                ' units. Columns 31 and 32 follow the same rule with their own dictionaries.
                If Me._tabChangedRoomCool.ContainsKey(room) AndAlso Me._tabChangedRoomCool(room) <> -1 Then
                    .Item(r, 30) = Me._tabChangedRoomCool(room)
                Else
                    .Item(r, 30) = CurrentDocument.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, room.LoadCooling, True, False)
                End If
                If Me._tabChangedRoomSens.ContainsKey(room) AndAlso Me._tabChangedRoomSens(room) <> -1 Then
                    .Item(r, 31) = Me._tabChangedRoomSens(room)
                Else
                    .Item(r, 31) = CurrentDocument.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, room.LoadSensible, True, False)
                End If
                If Me._tabChangedRoomHeat.ContainsKey(room) AndAlso Me._tabChangedRoomHeat(room) <> -1 Then
                    .Item(r, 32) = Me._tabChangedRoomHeat(room)
                Else
                    .Item(r, 32) = CurrentDocument.UnitSetting.BaseUnitToUnitText(PhysicalUnitType.Capacity, room.LoadHeating, True, False)
                End If
                ' The Room placed as user data here is how SaveRooms maps each row back to its
                ' object, even after the grid is re-sorted.
                .Item(r, 33) = room.ROTCheck
                .SetUserData(r, 33, room)

                ' R32 rows pair label text with check values in columns 15 to 20 and keep the
                ' safety measurements as user data on column 28. ReCalcR32Columns then fills the
                ' dependent columns for this row.
                If Me._isR32VRF Then
                    .Item(r, 15) = Me._lessThan2_2mLabel
                    .Item(r, 16) = room.HeightLessThan2_2m
                    .Item(r, 17) = getString("D0005F0208")
                    .Item(r, 18) = room.LowestCheck
                    .Item(r, 19) = Me._moveOfPepleLabel
                    .Item(r, 20) = room.MoveRestricted
                    .SetUserData(r, 28, room.R32Safety)
                    ReCalcR32Columns(r)
                End If

            End With
        Next

        If Me._isR32VRF Then
            SetRoomLocationColWidth()
            SetSafetyEquipmentColWidth()
        End If

        ' The old row is restored only if it still exists. For example, if row 8 was selected and
        ' only 6 rows remain, the grid keeps its own current row.
        If row < Me._roomsGrid.Rows.Count Then
            Me._roomsGrid.Row = row
        End If
        Me._roomsGrid.Col = column
        ' A sort that was active before the reload is applied again to the same column.
        If sorted IsNot Nothing AndAlso sorted.Sort <> SortFlags.None Then
            Me._roomsGrid.Sort(sorted.Sort, sorted.Index)
        End If

        ' The cooling outdoor temperature comes from the system's design condition. When the
        ' condition tab is present, the value typed on that tab is used instead, and the room
        ' temperature limits and labels are then set from it.
        If Not Me._activeSystem Is Nothing AndAlso Not Me._activeSystem.SystemDivision Is Nothing Then
            Dim outdoorTempCool As Decimal = Me._activeSystem.OuterDesignCondition.DB.Cooling
            If Me._propertyTab.TabPages.Contains(Me._conditionTabPage) Then
                outdoorTempCool = TextTools.GetNumValue(_outCoolDBNumeric, False)
            End If
            '暖房設定温度が入力制限を行う温度が変わった場合に変更する処理
            initRoomTempMinMaxLabels(Me._activeSystem.SystemDivision, Me._activeSystem.GetTypicalFixedOutdoorUnit, outdoorTempCool)
        End If
    End Sub

    ''' <summary>
    ''' With isOnlyActive True, only the grid values are written into the Room objects, and the R32
    ''' recalculation and elevation update still run. With False, the active system is also
    ''' synchronised and recalculated.
    ''' </summary>
    Private Sub SaveRooms(isOnlyActive As Boolean)
        If Me._propertyTab.TabPages.Contains(Me._roomTabPage) = False Then
            Return
        End If
        With Me._roomsGrid
            For i As Integer = .Rows.Fixed To .Rows.Count - 1
                Dim room As Room = CType(.GetUserData(i, 33), Room)

                room.RoomName = CStr(.Item(i, 2))
                ' The floor is matched by key in _activefloors. When no floor matches, room.Floor
                ' keeps its previous value.
                Dim floorKey As Integer = CInt(.Item(i, 3))
                For Each floor As Floor In Me._activefloors
                    If floor.Key = floorKey Then
                        room.Floor = floor
                        Exit For
                    End If
                Next

                ' Decimal.TryParse leaves 0 when a cell is empty or cannot be parsed, so such
                ' cells are stored as 0 after unit conversion.
                Dim temp As [Decimal] = 0
                Decimal.TryParse(CStr(.Item(i, 4)), temp)
                room.CoolDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, temp)            '室内側TI(冷房)[DB]

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 5)), temp)
                room.CoolWB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, temp)            '室内側TI(冷房)[WB]

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 6)), temp)
                room.CoolRH = temp                                                                              '室内側TI(冷房)[%]

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 7)), temp)
                room.HeatDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, temp)            '室内側TI(暖房)[DB]

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 8)), temp)
                room.AFACDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, temp)            '入口湿球[DB]

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 9)), temp)
                room.AFACWB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, temp)            '入口湿球[WB]

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 10)), temp)
                room.AFARH = temp                                                                               '室内相対湿度

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 11)), temp)
                room.AFAHDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, temp)            '入口乾球[DB] 

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 12)), temp)
                room.Area = GetBaseArea(CDbl(temp))
                temp = 0
                Decimal.TryParse(CStr(.Item(i, 14)), temp)
                room.Volume = GetBaseVolume(CDbl(temp))

                ' Load values are rounded to the RoomLoad editor's DecimalPlaces by formatting and
                ' parsing again. For example, with 1 decimal place the format is "0.0", and 12.34
                ' becomes 12.3 before conversion to base units.
                Dim numeditor As NumericUpDown = CType(.Styles("RoomLoad").Editor, NumericUpDown)
                Dim decimalPlace As String = "0." & New String("0"c, numeditor.DecimalPlaces)

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 30)), temp)
                Decimal.TryParse(temp.ToString(decimalPlace), temp)
                room.LoadCooling = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, temp)

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 31)), temp)
                Decimal.TryParse(temp.ToString(decimalPlace), temp)
                room.LoadSensible = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, temp)

                temp = 0
                Decimal.TryParse(CStr(.Item(i, 32)), temp)
                Decimal.TryParse(temp.ToString(decimalPlace), temp)
                room.LoadHeating = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, temp)

                room.ROTCheck = CBool(.Item(i, 33))

                ' Outside R32 mode, the three flags and the safety data are left as they are,
                ' except LowestCheck, which is cleared.
                If Me._isR32VRF Then
                    room.HeightLessThan2_2m = .GetCellCheck(i, 16) = CheckEnum.Checked
                    room.LowestCheck = .GetCellCheck(i, 18) = CheckEnum.Checked
                    room.MoveRestricted = .GetCellCheck(i, 20) = CheckEnum.Checked

                    Dim safetyEquipment As Object = .GetUserData(i, 28)
                    If safetyEquipment IsNot Nothing AndAlso TypeOf safetyEquipment Is R32SafetyMeasurements Then
                        room.R32Safety = CType(safetyEquipment, R32SafetyMeasurements)
                    End If
                Else
                    room.LowestCheck = False
                End If

                ' ReCalcR32Columns is called for every row, whatever the mode.
                ReCalcR32Columns(i)
            Next

            ' A row with a blank name removes its room: every indoor unit in every tubing system
            ' that points to that room key is unlinked, and the room is dropped from _activeRooms.
            If (Not isOnlyActive) AndAlso (Not Me._activeSystem Is Nothing) Then
                For i As Integer = .Rows.Fixed To .Rows.Count - 1
                    Dim room As Room = CType(.GetUserData(i, 33), Room)

                    If .Item(i, 2) = "" Then
                        For Each system As TubingSystem In CurrentDocument.TubingSystems
                            For Each indoor As IndoorUnit In system.IndoorUnits
                                If Not indoor.Room Is Nothing AndAlso indoor.Room.Key = room.Key Then
                                    indoor.Room = Nothing
                                End If
                            Next
                        Next
                        'アクティブシステムからも削除
                        Me._activeRooms.Remove(room)
                    End If
                Next

                'AASアクティブシステムの室をコレクションアクティブシステムに合わせる(別権代入を再現する)
                '1)既にあれば上書き
                '2)コレクションにあれば追加
                '3)アクティブシステムにない室は削除
                For i As Integer = Me._activeSystem.Rooms.Count - 1 To 0 Step -1
                    Dim room As Room = Me._activeSystem.Rooms.ItemAt(i)
                    If Me._activeRooms.Contains(room.Key) Then
                        ' Rooms already in the active system are kept as the same objects and
                        ' updated through Import from the matching _activeRooms entry. Rooms
                        ' missing from _activeRooms are removed.
                        room.Import(Me._activeRooms(room.Key))
                    Else
                        Me._activeSystem.Rooms.RemoveAt(i)
                    End If
                Next

                For Each room As Room In Me._activeRooms
                    If Not Me._activeSystem.Rooms.Contains(room.Key) Then
                        ' Add(key) creates the new room in the active system, and Import fills it
                        ' from the edited room.
                        Me._activeSystem.Rooms.Add(room.Key).Import(room)
                    End If
                Next
                'AASアクティブシステムとコレクションアクティブシステムの順序を揃える
                For i As Integer = 0 To Me._activeRooms.Count - 1
                    Dim room As Room = Me._activeRooms.ItemAt(i)
                    If i <> Me._activeSystem.Rooms.IndexOf(room.Key) Then
                        Dim moveRoom As Room = Me._activeSystem.Rooms(room.Key)
                        Me._activeSystem.Rooms.Remove(moveRoom)
                        Me._activeSystem.Rooms.Insert(i, moveRoom)
                    End If
                Next

                ' 室内機所属の室(居室)が処理区分＝全外格上げの場合
                ' 外気導入基本設定M1003 外気処理予備の設定を満たす場合、
                ' 外格上げの風量設定、外気処理機の容量・電力、水系統選択の更新を 行う。

                For Each room As Room In Me._activeSystem.Rooms
                    For Each indoor As IndoorUnit In Me._activeSystem.IndoorUnits
                        ' Units are matched to rooms by key, and indoor.Room is then set to the
                        ' active system's own room object.
                        If Not indoor.Room Is Nothing AndAlso indoor.Room.Key = room.Key Then
                            indoor.Room = room
                            '外気処理に関する更新
                            Dim IsFa As Boolean = Me._activeSystem.SystemDivision.IsFreshAir  ' 処理区分全外気 open tubingSystem p.950
                            ' afaFlag is fixed at True, so this test passes when any one of the
                            ' four system properties is True. A unit passing IsAllFreshAir_Utype
                            ' in such a system is then treated like a fresh-air division.
                            If Not IsFa AndAlso indoor.IsAllFreshAir_Utype(True) Then   'UTLによる外気処理
                                'SMMS-uの場合は、システム単位で全外or混合判定を行う
                                Dim afaFlag As Boolean = True
                                If afaFlag = Me._activeSystem.IsSMMS_u_Standard OrElse afaFlag = Me._activeSystem.IsSMMS_u_FA_SameProcOtherSystem OrElse
                                    afaFlag = Me._activeSystem.IsSMMS_Infinity_Standard OrElse afaFlag = Me._activeSystem.IsSHRM_Advance_Standard Then
                                    IsFa = True
                                End If
                            End If

                            ' Fresh-air units take the room's AFA inlet values, and other units
                            ' take the room's normal indoor values. The loads are copied in both
                            ' cases.
                            If IsFa Then
                                indoor.Temperature.DB.Cooling = room.AFACDB
                                indoor.Temperature.WB.Cooling = room.AFACWB
                                indoor.Temperature.RH.Cooling = room.AFARH
                                indoor.Temperature.DB.Heating = room.AFAHDB
                            Else
                                indoor.Temperature.DB.Cooling = room.CoolDB
                                indoor.Temperature.WB.Cooling = room.CoolWB
                                indoor.Temperature.RH.Cooling = room.CoolRH
                                indoor.Temperature.DB.Heating = room.HeatDB
                            End If
                            indoor.RequiredCooling = room.LoadCooling
                            indoor.RequiredSensible = room.LoadSensible
                            indoor.RequiredHeating = room.LoadHeating
                        End If
                    Next
                Next

                ' Calculation runs only after every matched indoor unit has received its room's
                ' conditions and loads.
                Me._activeSystem.Calculation()
                For Each ventilator As Ventilator In Me._activeSystem.Ventilators
                    Dim n As Room = ventilator.Room
                Next
                For Each kit As ERVKit In Me._activeSystem.ERVKits
                    Dim n As Room = kit.Room
                Next
            End If
            ' In a single floor structure, each unit with automatic elevation takes its room's
            ' floor elevation, or 0 when the room or floor is missing. This runs whatever the
            ' value of isOnlyActive.
            If Not Me._activeSystem Is Nothing AndAlso Me._activeSystem.FloorStructure = FloorStructureKey.Single Then
                For Each channel As IndoorUnit In Me._activeSystem.IndoorUnits
                    If channel.IsAutomaticElevation Then
                        If channel.Room IsNot Nothing AndAlso channel.Room.Floor IsNot Nothing Then
                            channel.Elevation = channel.Room.Floor.Elevation
                        Else
                            channel.Elevation = 0D
                        End If
                    End If
                Next
            End If
        End With

    End Sub

#End Region

End Class
