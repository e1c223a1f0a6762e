' Holds the room tab of the file property dialog, where each grid row is tied to a Room object
' stored as user data in that row's ROT column. The new, duplicate and remove buttons add or drop
' grid rows and their Room objects in _activeRooms together. SaveRooms2 later walks the rows,
' converts display units to base units and writes the values into those Room objects. It also
' deletes rooms whose name cell is empty. Helper routines fill suggested loads from area and ROT
' rates, show the allowed indoor temperature ranges, detect duplicate names, and fill the
' refrigerant density column, coloring it against the limit. Every routine that reads a row
' depends on the Room having been attached with SetUserData when the row was created.
Option Strict Off
Option Explicit On

Imports System.Linq
Imports Microsoft.VisualBasic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports C1.Win.C1FlexGrid
Imports xlPDIndoorUnitLibrary
Imports Belnedex.ExBook.EC
Imports System.Windows.Forms.DataVisualization.Charting
Imports C1.Win.C1Input
Imports Belnedex.Win.Drawing
Imports Belnedex.Win.Drawing.Axis
Imports C1.Win.C1List
Imports ST.Common.ErrorLog
Imports TD.StPDIndoorUnitLibrary
Imports SpgDocumentService.SpgDoc.Base
Imports LimitOverrides = xlPDIndoorUnitLibrary.Ver3Base.Implements.LimitOverrides
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Security.Cryptography
Imports SpgDocumentService.SpgDoc.Base.Collection
Imports System.IO.Compression
Imports Belnedex.CadDrawing
Imports TD.ACET.SystemDrawing.Element
Imports TD.ACET.SystemDrawing.Dimension
Imports TD.ACET.SystemDrawing.FileDrawing
Imports TD.ACET.SystemDrawing.Model.SheetDrawFilter
Imports ST.Common

Partial Public Class FileProperty
    Inherits DialogBaseBase

    '<summary>
    '室の変更を反映する
    '</summary>
    Private Sub SaveRooms2(isOnlyActive As Boolean)
        ' Rooms are written back only while the room tab is part of the dialog; otherwise the Room
        ' objects keep their current values.
        If _propertyTab.TabPages.Contains(_roomTabPage) Then
            With _roomsGrid
                Dim oldRoomCoolingTempMin As Decimal
                Dim oldAreaNum As Decimal
                Dim oldVolumeNum As Decimal

                Dim oldRoomLoadCooling As Decimal
                Dim oldRoomLoadSensible As Decimal
                Dim oldRoomLoadHeating As Decimal

                ' The three dictionaries are rebuilt on every call. Each named row's Room gets an
                ' entry of -1, which the load steps below replace with the load exactly as typed,
                ' in display units, not in base units.
                _tabChangedRoomCool.Clear()
                _tabChangedRoomSens.Clear()
                _tabChangedRoomHeat.Clear()
                For i As Integer = .Rows.Fixed To .Rows.Count - 1
                    ' The Room bound to this row when the new or duplicate button created it.
                    Dim room As Room = .GetUserData(i, RoomCols.ROT)

                    ' A row whose name cell is empty counts as a deleted room and goes to the Else
                    ' branch.
                    If Not .Item(i, RoomCols.Room) Is Nothing Then
                        room.RoomName = .Item(i, RoomCols.Room).ToString()
                        _tabChangedRoomCool.Add(room, -1)
                        _tabChangedRoomSens.Add(room, -1)
                        _tabChangedRoomHeat.Add(room, -1)

                        '基準階数を取得
                        Dim changedFloorKey As Integer = CInt(.Item(i, RoomCols.Floor))
                        ' If no active floor has the entered key, the room keeps the floor it
                        ' already had.
                        For Each floor As Floor In _activefloors
                            If (floor.Key = changedFloorKey) Then
                                room.Floor = floor
                                Exit For
                            End If
                        Next
                        '要件温度を取得 DB,WB,RHは、RefreshObjects時に再表示した値を利用する？
                        oldRoomCoolingTempMin = 0
                        ' Decimal.TryParse leaves 0 when the cell is empty or not numeric, so such
                        ' a cell is stored as 0 display units before conversion. The RH columns
                        ' are saved without conversion because they are not temperatures.
                        Decimal.TryParse(.Item(i, RoomCols.DB), oldRoomCoolingTempMin)
                        room.CoolDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, oldRoomCoolingTempMin)
                        oldRoomCoolingTempMin = 0
                        Decimal.TryParse(.Item(i, RoomCols.WB), oldRoomCoolingTempMin)
                        room.CoolWB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, oldRoomCoolingTempMin)
                        oldRoomCoolingTempMin = 0
                        Decimal.TryParse(.Item(i, RoomCols.RH), oldRoomCoolingTempMin)
                        room.CoolRH = oldRoomCoolingTempMin
                        oldRoomCoolingTempMin = 0
                        Decimal.TryParse(.Item(i, RoomCols.DBHeat), oldRoomCoolingTempMin)
                        room.HeatDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, oldRoomCoolingTempMin)

                        oldRoomCoolingTempMin = 0
                        Decimal.TryParse(.Item(i, RoomCols.AFADB_C), oldRoomCoolingTempMin)
                        room.AFACDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, oldRoomCoolingTempMin)
                        oldRoomCoolingTempMin = 0
                        Decimal.TryParse(.Item(i, RoomCols.AFAWB), oldRoomCoolingTempMin)
                        room.AFACWB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, oldRoomCoolingTempMin)
                        oldRoomCoolingTempMin = 0
                        Decimal.TryParse(.Item(i, RoomCols.AFARH), oldRoomCoolingTempMin)
                        room.AFARH = oldRoomCoolingTempMin
                        oldRoomCoolingTempMin = 0
                        Decimal.TryParse(.Item(i, RoomCols.AFADB_H), oldRoomCoolingTempMin)
                        room.AFAHDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, oldRoomCoolingTempMin)

                        oldAreaNum = 0
                        Decimal.TryParse(.Item(i, RoomCols.Area), oldAreaNum)
                        ' GetBaseArea and GetBaseVolume turn the displayed area and volume into
                        ' base units, matching the temperature and capacity conversions around
                        ' them.
                        room.Area = GetBaseArea(oldAreaNum)

                        oldVolumeNum = 0
                        Decimal.TryParse(.Item(i, RoomCols.Volume), oldVolumeNum)
                        room.Volume = GetBaseVolume(oldVolumeNum)

                        oldRoomLoadCooling = 0
                        Decimal.TryParse(.Item(i, RoomCols.LoadCool), oldRoomLoadCooling)
                        room.LoadCooling = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, oldRoomLoadCooling)
                        ' The entry was added as -1 just above, so this stores the typed value.
                        ' For example, a cell showing 3.5 records 3.5 here, while room.LoadCooling
                        ' holds its base-unit equivalent.
                        If (_tabChangedRoomCool.Item(room) = -1) Then
                            _tabChangedRoomCool.Item(room) = oldRoomLoadCooling
                        End If

                        oldRoomLoadSensible = 0
                        Decimal.TryParse(.Item(i, RoomCols.LoadSens), oldRoomLoadSensible)
                        room.LoadSensible = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, oldRoomLoadSensible)
                        If (_tabChangedRoomSens.Item(room) = -1) Then
                            _tabChangedRoomSens.Item(room) = oldRoomLoadSensible
                        End If

                        oldRoomLoadHeating = 0
                        Decimal.TryParse(.Item(i, RoomCols.LoadHeat), oldRoomLoadHeating)
                        room.LoadHeating = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Capacity, oldRoomLoadHeating)
                        If (_tabChangedRoomHeat.Item(room) = -1) Then
                            _tabChangedRoomHeat.Item(room) = oldRoomLoadHeating
                        End If

                        'ROT率(0.2,0.3,0.4)
                        room.ROTCheck = CBool(.Item(i, RoomCols.ROT))

                        ' The R32 flags are read only for an R32 VRF system. Otherwise LowestCheck
                        ' and Ventilation are cleared, while the height, movement and safety
                        ' values keep what they had.
                        If _isR32VRF Then
                            room.HeightLessThan2_2m = (.GetCellCheck(i, RoomCols.LessThan2_2m) = CheckEnum.Checked)
                            room.LowestCheck = (.GetCellCheck(i, RoomCols.RoomLoc_Check) = CheckEnum.Checked)
                            room.MoveRestricted = (.GetCellCheck(i, RoomCols.MoveRestricted) = CheckEnum.Checked)
                            room.Ventilation = (.GetCellCheck(i, RoomCols.Ventilation) = CheckEnum.Checked)
                            Dim ud = .GetUserData(i, RoomCols.SafetyMeasurement)
                            ' The safety measure is replaced only when the cell's user data really
                            ' is an R32SafetyMeasurements; anything else leaves the previous
                            ' value.
                            If ud IsNot Nothing AndAlso TypeOf ud Is R32SafetyMeasurements Then
                                room.R32Safety = CType(ud, R32SafetyMeasurements)
                            End If

                        Else
                            room.LowestCheck = False
                            room.Ventilation = False
                        End If

                        ' Runs after every field of the Room has been written, so the R32 columns
                        ' are recalculated from the saved values.
                        ReCalcR32Columns(i)

                    Else
                        ' Detaches every indoor unit in every tubing system whose room has this
                        ' room's key, so no unit still points at the deleted room. The match is by
                        ' key, not by reference.
                        For Each tubingsystem As TubingSystem In CurrentDocument.TubingSystems
                            For Each indoor As IndoorUnit In tubingsystem.IndoorUnits
                                If Not (indoor.Room Is Nothing) Then
                                    If indoor.Room.Key = room.Key Then
                                        indoor.Room = Nothing
                                    End If
                                End If
                            Next
                        Next tubingsystem
                        _activeRooms.Remove(room)

                    End If
                Next

            End With
        End If

    End Sub

    '部屋の追加
    Private Sub _newRoomButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _newRoomButton.Click

        With _roomsGrid
            Dim irow As Integer
            Dim targetCellRange As C1.Win.C1FlexGrid.CellRange
            Dim room As Room

            ' The new room is always appended as the last row.
            .Rows.Count += 1
            irow = .Rows.Count - 1

            ' Each of the eight temperature and humidity columns gets its default from
            ' GetInitRoomTemperature, keyed by the column.
            .Item(irow, RoomCols.DB) = GetInitRoomTemperature(False, RoomCols.DB)
            .Item(irow, RoomCols.WB) = GetInitRoomTemperature(False, RoomCols.WB)
            .Item(irow, RoomCols.RH) = GetInitRoomTemperature(False, RoomCols.RH)
            .Item(irow, RoomCols.DBHeat) = GetInitRoomTemperature(False, RoomCols.DBHeat)
            .Item(irow, RoomCols.AFADB_C) = GetInitRoomTemperature(False, RoomCols.AFADB_C)
            .Item(irow, RoomCols.AFAWB) = GetInitRoomTemperature(False, RoomCols.AFAWB)
            .Item(irow, RoomCols.AFARH) = GetInitRoomTemperature(False, RoomCols.AFARH)
            .Item(irow, RoomCols.AFADB_H) = GetInitRoomTemperature(False, RoomCols.AFADB_H)

            .Item(irow, RoomCols.Area) = 0
            targetCellRange = .GetCellRange(irow, RoomCols.Area)
            ' StyleNew gives this one cell its own style, so every new row gets a separate area
            ' editor from MakeAreaNumEditor.
            targetCellRange.StyleNew.Editor = MakeAreaNumEditor()
            .Item(irow, RoomCols.Volume) = 0
            .Item(irow, RoomCols.InstallHeight) = 0

            ' The four R32 items each use a label cell plus a checkbox cell, and all four start
            ' unchecked.
            .Item(irow, RoomCols.RoomHeight) = _lessThan2_2mLabel
            .SetCellCheck(irow, RoomCols.LessThan2_2m, CheckEnum.Unchecked)
            .Item(irow, RoomCols.RoomLocation) = MyBase.getString("D0005F0208")
            .SetCellCheck(irow, RoomCols.RoomLoc_Check, CheckEnum.Unchecked)
            .Item(irow, RoomCols.MoveOfPeple) = _moveOfPepleLabel
            .SetCellCheck(irow, RoomCols.MoveRestricted, CheckEnum.Unchecked)
            .Item(irow, RoomCols.Ventilation) = MyBase.getString("D0005F0232")
            .SetCellCheck(irow, RoomCols.Ventilation, CheckEnum.Unchecked)

            .Item(irow, RoomCols.RoomDensity) = 0
            .Item(irow, RoomCols.LoadCool) = 0
            .Item(irow, RoomCols.LoadSens) = 0
            .Item(irow, RoomCols.LoadHeat) = 0
            ' The ROT check starts out matching the all-ROT checkbox.
            .SetCellCheck(irow, RoomCols.ROT, If(_allROTCheckBox.Checked, CheckEnum.Checked, CheckEnum.Unchecked))

            '行の最後にRoomオブジェクトを追加する
            room = _activeRooms.Add()
            'UserDataにもRoomオブジェクトを追加する
            .SetUserData(irow, RoomCols.ROT, room)
        End With

        ' The Room created above is now linked through the ROT user data, which SaveRooms2 and the
        ' remove button read. Selection moves to the new row, and the name column gets focus only
        ' when the grid can take it.
        _roomsGrid.Row = _roomsGrid.Rows.Count - 1
        If _roomsGrid.CanFocus Then
            _roomsGrid.Col = RoomCols.Room
            _roomsGrid.Focus()
        End If

        ' The density column is refreshed so its values and visibility include the new row.
        UpdateRoomDensityColumn()
        SetRoomLocationColWidth()

    End Sub

    '部屋の削除
    Private Sub _removeRoomButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _removeRoomButton.Click

        With _roomsGrid
            Dim currentRow As Integer = .Row
            ' Nothing happens when the cursor is on a fixed header row.
            If .Row >= .Rows.Fixed Then
                Dim room As Room = .GetUserData(.Row, RoomCols.ROT)
                ' The Contains guard means the grid row is still removed even if its Room is no
                ' longer in _activeRooms.
                If _activeRooms.Contains(room) Then
                    _activeRooms.Remove(room)
                End If
                If .Rows.Count > currentRow Then
                    .Rows.Remove(.Row)
                    ' Selection steps up one row but never into the headers. For example, with one
                    ' fixed row, removing row 3 selects row 2, and removing row 1 leaves the
                    ' selection as the grid sets it.
                    If currentRow > .Rows.Fixed Then
                        .Row = Math.Max(currentRow - 1, .Rows.Fixed)
                    End If
                End If
            End If
        End With

        ' Recomputed because a row is gone; the column is hidden if no remaining row gives a valid
        ' density.
        UpdateRoomDensityColumn()

    End Sub

    '室のコピー
    Private Sub _duplicateSelectedRoomsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _duplicateSelectedRoomsButton.Click

        With _roomsGrid
            Dim baseRow As Integer = .Row
            'baseRowが有効な行を指して入ればコピー処理する。
            If baseRow >= .Rows.Fixed Then
                Dim targetRow As Integer
                Dim room As Room
                Dim targetCellRange As C1.Win.C1FlexGrid.CellRange

                'Newボタンの処理
                '→行の追加
                .Rows.Count += 1
                targetRow = .Rows.Count - 1
                ' Copies the cells from the button column through ROT in enum order, so the ROT
                ' check state is copied too. The RoomHeight to SafetyMeasurement range is skipped,
                ' which leaves those R32 label and check cells empty in the copy.
                For roomCol As RoomCols = RoomCols.button To RoomCols.ROT

                    If roomCol >= RoomCols.RoomHeight AndAlso roomCol <= RoomCols.SafetyMeasurement Then Continue For

                    .Item(targetRow, roomCol) = .Item(baseRow, roomCol)
                Next
                ' For example, "Office" becomes "Office(copy)". Copying the same row twice yields
                ' two identical names, which CheckRoomName reports.
                .Item(targetRow, RoomCols.Room) &= "(copy)"
                '行の最後にRoomオブジェクトを追加する
                room = _activeRooms.Add()

                'UserDataにもRoomオブジェクトを追加する
                .SetUserData(targetRow, RoomCols.ROT, room)

                ' The copy gets its own area editor, as new rows do, instead of sharing the source
                ' cell's editor.
                targetCellRange = .GetCellRange(targetRow, RoomCols.Area)
                targetCellRange.StyleNew.Editor = MakeAreaNumEditor()

                ' The copy is selected; unlike the new button, this handler does not refresh the
                ' density column or move focus.
                _roomsGrid.Row = _roomsGrid.Rows.Count - 1
            End If
        End With

    End Sub

    ''' <summary>
    ''' Enables or disables the grid, the room buttons and the dialog's OK and Cancel buttons
    ''' together, so the dialog cannot be closed while the room tab is disabled.
    ''' </summary>
    Private Sub SetRoomTabEnable(ByVal value As Boolean)

        _roomsGrid.Enabled = value
        _roomOrderGroupBox.Enabled = value

        _newRoomButton.Enabled = value
        _removeRoomButton.Enabled = value
        _duplicateSelectedRoomsButton.Enabled = value

        _okButton.Enabled = value
        _cancelButton.Enabled = value

    End Sub
    '室温度段数ラベル、外気温度が変更になった時、あるいは表示時に表示の更新をする
    Private Sub initRoomTempMinMaxLabels(systemDivision As FixedSystemDivision,
                                         fou As FixedOutdoorUnit, coolODB As Decimal)
        ' The long temperature unit name is appended to every temperature label below.
        Dim unitText = UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Temperature))
        Dim ovr = _activeSystem.LimitOverrides

        Dim setting = _activeSystem.Document.UnitSetting

        Dim min = Decimal.Zero
        Dim max = Decimal.Zero

        ' USeries機器があるときは、T1,Twの入力条件における
        ' DXキット(22kw以下専用を含む)の設定温度の最低値と最高値の
        ' より小さい方の数値を基準とする
        '      USeries+DXキット22kw以下専用:21℃以上25℃以下
        '      USeries+DXキット22kwを超えるもの:20℃以上27℃以下
        ' の場合は、いずれにおいても21℃以上25℃以下とならなければならない。
        ' （いずれかのDXキットのため、条件をより厳しい方に合わせる）
        Dim useXMinMax = False
        ' Six values in three min/max pairs, as read below: indices 0 and 1 for cooling DB, 2 and
        ' 3 for cooling WB, 4 and 5 for heating DB.
        Dim xUseriesMinMax As Decimal() = New Decimal(5) {}
        ' The DX kit limits apply only when the combo has a selected item equal to TCTC.
        If _dxSelectCombo.Items.Count >= 1 AndAlso
            _dxSelectCombo.SelectedItem IsNot Nothing AndAlso
            _dxSelectCombo.SelectedItem = DxIFType.TCTC Then
            xUseriesMinMax = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(
                GetZoningTemperatureControlTCTC(),
                _hAmbient, Nothing)
            useXMinMax = True
        End If

        ' min and max are read back after each call, so the call fills them and overwrites the
        ' previous pair. The DX kit pair then replaces them for DB cooling, WB cooling and DB
        ' heating, but never for RH.
        FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorDBCooling,
        Decimal.Zero, systemDivision, fou, ovr, setting, min, max, _hAmbient, 0, Nothing, False)

        If useXMinMax Then
            min = xUseriesMinMax(0)
            max = xUseriesMinMax(1)
        End If

        ' The limits arrive in base units and are converted to the document's display unit before
        ' being shown.
        min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
        max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)

        _indoorDBCoolMinLabel.Text = String.Format("{0}{1}", min, unitText)
        _indoorDBCoolMaxLabel.Text = String.Format(" - {0}{1}", max, unitText)

        '室内WB冷房
        Dim odb As Decimal = _activeSystem.OuterDesignCondition.DB.Cooling

        '条件タブがある場合、外気DB冷房を取得

        If _propertyTab.TabPages.Contains(_conditionTabPage) = True Then
            ' When the condition tab is present, its not-yet-saved outdoor cooling DB is used, so
            ' the WB range follows what the user is typing.
            odb = TextTools.GetNumValue(_outCoolDBNumeric, False)
        End If

        FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorWBCooling,
        odb, systemDivision, fou, ovr, setting, min, max, _hAmbient, 0, Nothing, False)

        If useXMinMax Then
            min = xUseriesMinMax(2)
            max = xUseriesMinMax(3)
        End If

        min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
        max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)

        _indoorWBCoolMinLabel.Text = String.Format("{0}{1}", min, unitText)
        _indoorWBCoolMaxLabel.Text = String.Format(" - {0}{1}", max, unitText)

        '冷房RH
        Dim rhUnitText = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0005F0056")
        FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorRHCooling,
        Decimal.Zero, systemDivision, fou, ovr, setting, min, max, _hAmbient, 0, Nothing, False)

        ' RH limits are shown as returned, without unit conversion, followed by the resource text
        ' suffix.
        _indoorRHCoolMinLabel.Text = String.Format("{0}{1}", min, rhUnitText)
        _indoorRHCoolMaxLabel.Text = String.Format(" - {0}{1}", max, rhUnitText)

        '暖房DB
        Dim heatingText = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0005F0099")
        ' Unlike the cooling calls, the heating call also passes _activeSystem.
        FixedDatas.GetDesignConditionMinMax(DesignConditionTypes.IndoorDBHeating,
        Decimal.Zero, systemDivision, fou, ovr, setting, min, max, _hAmbient, 0, _activeSystem, False)

        If useXMinMax Then
            min = xUseriesMinMax(4)
            max = xUseriesMinMax(5)
        End If

        min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
        max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)

        _indoorDBHeatingLabel.Text = String.Format("{0} {1}{3} - {2}{3}", heatingText, min, max, unitText)

        ' The max labels share one left edge 7 pixels inside the right edge of the wider min
        ' label, so the dashes line up. The heating label sits 10 pixels to the right of the DB
        ' max label.
        Dim maxLabelLeft As Integer = Math.Max(_indoorDBCoolMinLabel.Right, _indoorWBCoolMinLabel.Right) - 7
        _indoorDBCoolMaxLabel.Left = maxLabelLeft
        _indoorWBCoolMaxLabel.Left = maxLabelLeft
        _indoorRHCoolMaxLabel.Left = maxLabelLeft

        _indoorDBHeatingLabel.Left = _indoorDBCoolMaxLabel.Right + 10

    End Sub
    '室負荷計算
    Private Sub CalcRoomLoad(row As Integer, room As Room)

        With _roomsGrid
            ' The displayed area is converted to base units before it is multiplied by the ROT
            ' rate.
            Dim areaNumeric As Decimal = GetBaseArea(CDec(.GetData(row, RoomCols.Area)))
            ' The RoomLoad style's editor supplies the decimal places and the bounds used for all
            ' three loads.
            Dim areaScale As NumericUpDown = CType(.Styles("RoomLoad").Editor, NumericUpDown)

            ' Load is area times the room's ROT rate. For example, 20 m2 at a cooling rate of 0.15
            ' gives 3.0, which is then converted to the display capacity unit.
            Dim RoomLoadBase As Decimal = areaNumeric * room.ROTValue.Cooling '面積[m2]*負荷[kWm2]=負荷[w]
            Dim RoomLoad As Decimal = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, RoomLoadBase)

            RoomLoad = Math.Round(RoomLoad, areaScale.DecimalPlaces, MidpointRounding.AwayFromZero)

            ' The rounded value is clamped to the editor's range. For example, 1200 with a Maximum
            ' of 999.9 is stored as 999.9, so the cell never holds a value its editor would
            ' reject.
            If (RoomLoad > areaScale.Maximum) Then
                .Item(row, RoomCols.LoadCool) = areaScale.Maximum
            ElseIf (RoomLoad < areaScale.Minimum) Then
                .Item(row, RoomCols.LoadCool) = areaScale.Minimum
            Else
                .Item(row, RoomCols.LoadCool) = RoomLoad
            End If

            ' The same computation is repeated for the sensible load, using the sensible ROT rate.
            RoomLoadBase = areaNumeric * room.ROTValue.Sensible '面積[m2]*負荷[kWm2]=負荷[w]
            RoomLoad = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, RoomLoadBase)

            RoomLoad = Math.Round(RoomLoad, areaScale.DecimalPlaces, MidpointRounding.AwayFromZero)

            If (RoomLoad > areaScale.Maximum) Then
                .Item(row, RoomCols.LoadSens) = areaScale.Maximum
            ElseIf (RoomLoad < areaScale.Minimum) Then
                .Item(row, RoomCols.LoadSens) = areaScale.Minimum
            Else
                .Item(row, RoomCols.LoadSens) = RoomLoad
            End If

            ' The same computation is repeated for the heating load, using the heating ROT rate.
            RoomLoadBase = areaNumeric * room.ROTValue.Heating '面積[m2]*負荷[kWm2]=負荷[w]
            RoomLoad = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Capacity, RoomLoadBase)

            RoomLoad = Math.Round(RoomLoad, areaScale.DecimalPlaces, MidpointRounding.AwayFromZero)

            If (RoomLoad > areaScale.Maximum) Then
                .Item(row, RoomCols.LoadHeat) = areaScale.Maximum
            ElseIf (RoomLoad < areaScale.Minimum) Then
                .Item(row, RoomCols.LoadHeat) = areaScale.Minimum
            Else
                .Item(row, RoomCols.LoadHeat) = RoomLoad
            End If
        End With

    End Sub
    'roomGridの室名に重複があるかどうかを戻す。
    Private Function CheckRoomName() As Boolean
        ' Returns True at the first repeated name, comparing exact and case-sensitive strings. Two
        ' unnamed rows both convert to Nothing and also count as a repeat.
        Dim exists = New List(Of String)()
        With _roomsGrid
            For i As Integer = .Rows.Fixed To .Rows.Count - 1
                Dim roomName = CStr(.GetData(i, RoomCols.Room))
                If exists.Contains(roomName) Then Return True
                exists.Add(roomName)
            Next
        End With

        Return False
    End Function
    'Rommgridの室密度計算列：R32冷媒系統のOU=0（ＦＵのみ）ならば非表示にする
    Private Function UpdateRoomDensityColumn() As Boolean
        Dim roomFlexgrid = _roomsGrid

        ' With no outdoor units the column is hidden and False is returned, without touching any
        ' cell.
        If _activeSystem.OutdoorUnits.Count <= 0 Then
            roomFlexgrid.Cols(RoomCols.RoomDensity).Visible = False
            Return False
        End If

        '有効なセルがあるとき表示する
        Dim validValue As Boolean = False

        'refdensity
        Dim refDensity As Decimal = CDec(_activeSystem.OwnerCollection.Document.Properties.GetLimitDensity(_activeSystem.SystemDivision.RefrigerantType))
        ' The total refrigerant charge, including the additional charge, is the numerator for
        ' every row's density.
        Dim outInfoDensity As Double = _activeSystem.AdditionalChargeAmount(True)

        Dim baseDensity As Decimal = 0
        'R32の場合の密度計算

        Dim setting = _activeSystem.Document.UnitSetting
        ' The limit is converted to lb/ft units when the document is not metric, so it is compared
        ' in the same unit as the densities shown.
        If (setting.IsDensityMetric = False) Then
            refDensity = ConvertValue.DensityKgmeter_to_LbFeet(refDensity)
        End If

        ' Shared styles used to mark each density cell as over the limit (red) or within it
        ' (white).
        Dim redCellStyle As C1.Win.C1FlexGrid.CellStyle = roomFlexgrid.Styles.Add("red")
        redCellStyle.BackColor = Color.Red

        Dim whiteCellStyle As C1.Win.C1FlexGrid.CellStyle = roomFlexgrid.Styles.Add("white")
        whiteCellStyle.BackColor = Color.White

        For row As Integer = roomFlexgrid.Rows.Fixed To roomFlexgrid.Rows.Count - 1
            Dim StrArea = CStr(roomFlexgrid.GetData(row, RoomCols.Area))
            Dim StrVolume = CStr(roomFlexgrid.GetData(row, RoomCols.Volume))
            ' A row with an empty area or volume keeps a density of 0.
            If StrArea IsNot Nothing AndAlso
                StrVolume IsNot Nothing Then
                ' A divisor of 0 means the density cannot be judged, so that row shows 0 and does
                ' not make the column visible.
                Dim wBase = CalcR32RefrigerantInfo.GetRoomDensityCalcVolume(GetBaseArea(StrArea), GetBaseVolume(StrVolume))
                '密度範囲の判定出来ない場合　grid表示は未表示
                If Not wBase = 0 Then
                    validValue = True
                    '  refDensity: refrigerant type limit by densityValue
                    '  outInfoDensity: total charge amount included additionalchargeamount
                    If setting.IsDensityMetric Then
                        ' For example, a charge of 6 kg over a divisor of 50 gives 0.120, shown to
                        ' three places.
                        baseDensity = Math.Round(CDec(outInfoDensity / wBase), 3, MidpointRounding.AwayFromZero)
                        roomFlexgrid.Cols(RoomCols.RoomDensity).Format = "0.000"
                    Else
                        ' In non-metric mode the value is rounded to four places in metric first
                        ' and converted afterwards; the column format then shows four places.
                        baseDensity = Math.Round(CDec(outInfoDensity / wBase), 4, MidpointRounding.AwayFromZero)
                        baseDensity = ConvertValue.DensityKgmeter_to_LbFeet(baseDensity)
                        roomFlexgrid.Cols(RoomCols.RoomDensity).Format = "0.0000"
                    End If
                End If
            End If
            ' Every row is written, so invalid rows display 0 instead of a stale value.
            roomFlexgrid.Item(row, RoomCols.RoomDensity) = baseDensity

            '密度が範囲を越えた時はセル背景は赤色にする
            Dim cellRange As C1.Win.C1FlexGrid.CellRange = roomFlexgrid.GetCellRange(row, RoomCols.RoomDensity, row, RoomCols.RoomDensity)
            ' The EN378 flags come from the system unless the general tab is shown, in which case
            ' its checkboxes decide.
            Dim legislCompEN378 As Boolean = _activeSystem.LegislCompEN378 OrElse _activeSystem.LegislCompEN378_Tox

            If _propertyTab.TabPages.Contains(_generalTabPage) Then
                legislCompEN378 = _legEN378Check.Checked OrElse _legEN378ToxCheck.Checked
            End If

            If legislCompEN378 Then

                ' Red only when the density is strictly above the limit; a value equal to the
                ' limit stays white.
                If baseDensity > refDensity Then
                    cellRange.Style = redCellStyle
                Else
                    cellRange.Style = whiteCellStyle
                End If
            Else
                cellRange.Style = whiteCellStyle
            End If

            ' Reset so the next row cannot inherit this row's density.
            baseDensity = 0
        Next row

        ' The column stays visible only if at least one row produced a valid density.
        roomFlexgrid.Cols(RoomCols.RoomDensity).Visible = validValue

        Return validValue
    End Function

End Class
