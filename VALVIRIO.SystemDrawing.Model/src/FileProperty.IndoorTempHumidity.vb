' Keeps the room grid's indoor and intake-air temperature and humidity cells inside the limits of
' the active system, and links the numeric editors to the grid. The three reset routines get
' limits from FixedDatas.GetDesignConditionMinMax. When the DX selector shows TCTC, they swap in
' kit temperatures instead. They then convert the limits to the user's temperature unit and put
' them on one column editor. RoomValueChanged repeats the same lookup on each cell change, clamps
' the cell, and recomputes the paired humidity or wet-bulb cell in base units. The shared
' _dataLoading flag makes the two NumericUpDown value handlers return, and makes RoomValueChanged
' skip its derived recalculation.
Imports ST.Common
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Drawing2D
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports System.Security.Permissions
Imports VALVIRIO.SystemDrawing.Model.CrossDataGlobalModule
Imports System.ComponentModel
Imports VALVIRIO.SystemDrawing.Model.TextTools
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class FileProperty
    Inherits DialogBaseBase


#Region "室内温湿度条件"
    ''' <summary>
    ''' room欄の冷房WB最大最小を設定
    ''' </summary>
    Private Sub roomTabCoolingWBMinMaxReset()
        '2023/08/03 #2465【ACETシステム図】冷房WB１０℃～２４℃に修正_START

        Dim col As Integer = _roomsGrid.Col
        ' The current column is saved above and restored at the end, so the grid cursor ends where
        ' it started after the editor limits are changed.
        _roomsGrid.Col = 5

        Dim divType As FixedSystemDivision = GetSystemDivision()
        Dim taos As FixedOutdoorUnit = _activeSystem.GetTypicalFixedOutdoorUnit()
        Dim lo As LimitOverrides = _activeSystem.LimitOverrides
        Dim us As UnitSetting = _activeSystem.Document.UnitSetting
        Dim min As Decimal = Decimal.Zero
        Dim max As Decimal = Decimal.Zero

        ' The wet-bulb limits depend on the outdoor cooling dry-bulb. The stored design condition
        ' is the default. When the condition tab is shown, the live value in _outCoolDBNumeric
        ' replaces it, so the range follows edits that have not been saved yet.
        Dim designConditionAmbientDBCooling As Decimal = ' 外気条件-冷房DB(Single)
        _activeSystem.OuterDesignCondition.DB.Cooling
        If Me._propertyTab.TabPages.Contains(Me._conditionTabPage) Then
            designConditionAmbientDBCooling = TextTools.GetNumValue(Me._outCoolDBNumeric, False) ' DBは変更可とする
        End If

        ' min and max are filled by reference in base temperature units. The 0 and Nothing
        ' arguments are the places where the heating and intake-air variants pass _activeSystem or
        ' a control-board count.
        FixedDatas.GetDesignConditionMinMax(
            DesignConditionTypes.IndoorWBCooling,
            designConditionAmbientDBCooling, divType, taos, lo, us, min, max,
            _hAmbient, 0, Nothing, False)

        ' When the DX selector holds TCTC, the kit temperature array replaces the design-condition
        ' limits entirely. Across these routines, elements 0 and 1 bound cooling DB, 2 and 3 bound
        ' cooling WB, and 4 and 5 bound heating DB.
        If Me._dxSelectCombo.Items.Count >= 1 AndAlso Me._dxSelectCombo.SelectedItem IsNot Nothing AndAlso Me._dxSelectCombo.SelectedItem = DxIFType.TCTC Then
            ' DXタイプがTCTCの場合
            Dim kitValue As Decimal() = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(Me.GetZoningTemperatureControlTCTC(), _hAmbient, Nothing)
            min = kitValue(2)
            max = kitValue(3)
        End If

        ' 人に関わる値については、ユーザー単位とする
        min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
        max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)
        ' The editor gets its limits in the user's unit, the same unit the grid cells hold. The
        ' NumericUpDown then keeps typed values within this range.
        With CType(Me.colCoolingWB.Editor, NumericUpDown)
            .Minimum = min
            .Maximum = max
        End With
        _roomsGrid.Col = col

        '2023/08/03 #2465【ACETシステム図】冷房WB１０℃～２４℃に修正_END

    End Sub

    ''' <summary>
    ''' room欄の冷房DB最大最小を設定
    ''' </summary>
    Private Sub roomTabCoolingDBMinMaxReset()
        Dim col As Integer = _roomsGrid.Col
        ' The cursor is saved and restored the same way as in the wet-bulb routine, here around
        ' the dry-bulb column.
        _roomsGrid.Col = 4

        Dim divType As FixedSystemDivision = GetSystemDivision()
        Dim taos As FixedOutdoorUnit = _activeSystem.GetTypicalFixedOutdoorUnit()
        Dim lo As LimitOverrides = _activeSystem.LimitOverrides
        Dim us As UnitSetting = _activeSystem.Document.UnitSetting
        Dim min As Decimal = Decimal.Zero
        Dim max As Decimal = Decimal.Zero

        '2023/08/03 #2465【ACETシステム図】冷房WB１０℃～２４℃に修正_START

        FixedDatas.GetDesignConditionMinMax(
            DesignConditionTypes.IndoorDBCooling,
            Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, 0, Nothing, False)

        ' Under TCTC, cooling DB takes kit elements 0 and 1. The ambient DB argument above is
        ' zero, as in every lookup in this file except the wet-bulb ones.
        If Me._dxSelectCombo.Items.Count >= 1 AndAlso Me._dxSelectCombo.SelectedItem IsNot Nothing AndAlso Me._dxSelectCombo.SelectedItem = DxIFType.TCTC Then
            ' DXタイプがTCTCの場合
            Dim kitValue As Decimal() = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(Me.GetZoningTemperatureControlTCTC(), _hAmbient, Nothing)
            min = kitValue(0)
            max = kitValue(1)
        End If

        '2023/08/03 #2465【ACETシステム図】冷房WB１０℃～２４℃に修正_END

        ' 人に関わる値については、ユーザー単位とする
        min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
        max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)
        With CType(Me.colCoolingDB.Editor, NumericUpDown)
            .Minimum = min
            .Maximum = max
        End With
        _roomsGrid.Col = col
    End Sub

    ''' <summary>
    ''' room欄の暖房DB最大最小を設定
    ''' </summary>
    Private Sub roomTabHeatingDBMinMaxReset()
        Dim col As Integer = _roomsGrid.Col
        ' The cursor is saved and restored the same way as in the other reset routines, here
        ' around the heating column.
        _roomsGrid.Col = 7

        Dim divType As FixedSystemDivision = GetSystemDivision()
        Dim taos As FixedOutdoorUnit = _activeSystem.GetTypicalFixedOutdoorUnit()
        Dim lo As LimitOverrides = _activeSystem.LimitOverrides
        Dim us As UnitSetting = _activeSystem.Document.UnitSetting
        Dim min As Decimal = Decimal.Zero
        Dim max As Decimal = Decimal.Zero

        ' The heating lookup passes _activeSystem where the cooling lookups pass Nothing. The
        ' DBHeat case of RoomValueChanged repeats this exact call, so the editor range and the
        ' cell clamp agree.
        FixedDatas.GetDesignConditionMinMax(
            DesignConditionTypes.IndoorDBHeating,
            Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, 0, _activeSystem, False)

        ' Under TCTC, heating DB takes kit elements 4 and 5.
        If Me._dxSelectCombo.Items.Count >= 1 AndAlso Me._dxSelectCombo.SelectedItem IsNot Nothing AndAlso Me._dxSelectCombo.SelectedItem = DxIFType.TCTC Then
            ' DXタイプがTCTCの場合
            Dim kitValue As Decimal() = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(Me.GetZoningTemperatureControlTCTC(), _hAmbient, Nothing)
            min = kitValue(4)
            max = kitValue(5)
        End If

        ' 人に関わる値については、ユーザー単位とする
        min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
        max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)
        With CType(Me.colHeatingDB.Editor, NumericUpDown)
            .Minimum = min
            .Maximum = max
        End With
        _roomsGrid.Col = col
    End Sub

#End Region

    ''' <summary>
    ''' Copies an editor's value into the grid's current cell, then hands the same control to
    ''' DesignConditionNumericUpDown_ValueChanged. Nothing happens while data is loading or when the
    ''' sender is not a NumericUpDown.
    ''' </summary>
    Private Sub _numericUpDown_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

        If Me._dataLoading Then Return
        Dim nup As NumericUpDown = TryCast(sender, NumericUpDown)
        If nup Is Nothing Then Return

        ' SetData writes to the cell under the cursor, so this relies on the grid's Row and Col
        ' still pointing at the cell being edited.
        _roomsGrid.SetData(_roomsGrid.Row, _roomsGrid.Col, GetNumValue(nup, False))
        DesignConditionNumericUpDown_ValueChanged(nup, Nothing)
    End Sub

    ''' <summary>
    ''' Handles edits to room value cells. The old value is parsed from the cell's text, and the
    ''' handler stops when that text is not a number or equals the new value. Repeated ValueChanged
    ''' events therefore do not redo the recalculation.
    ''' </summary>
    Private Sub LoadNumeic_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
        If Me._dataLoading Then Return
        Dim nup As NumericUpDown = TryCast(sender, NumericUpDown)
        If nup Is Nothing Then Return

        Dim rowIdx As Integer = _roomsGrid.Row
        Dim gridColIdx As Integer = _roomsGrid.Col
        Dim gridValue As String = CStr(_roomsGrid.Item(rowIdx, gridColIdx))

        Dim oldValue As Decimal = 0
        ' An empty or non-numeric cell gives no old value, so the editor's value is not written
        ' back in that case.
        If Decimal.TryParse(gridValue, oldValue) = False Then Return
        Dim newValue As Decimal = GetNumValue(nup, False)
        If oldValue = newValue Then Return

        _roomsGrid.SetData(rowIdx, gridColIdx, newValue)

        ' A change in column 12 refreshes the row's volume and R32 columns, then its room load,
        ' then its area check. A change in columns 30 to 32 can uncheck column 33.
        Select Case gridColIdx
            Case 12
                ReCalcVolume(rowIdx)
                ReCalcR32Columns(rowIdx)

                ' The Room object comes from the user data of the ROT column. A row without one
                ' skips the load and area steps, but its volume and R32 columns have already been
                ' refreshed.
                Dim r As Room = CType(_roomsGrid.GetUserData(rowIdx, RoomCols.ROT), Room)
                If r IsNot Nothing Then
                    Dim useCheck As Boolean = _roomsGrid.GetCellCheck(rowIdx, RoomCols.ROT) = CheckEnum.Checked
                    If useCheck Then
                        ' _rotCheckAction is raised while CalcRoomLoad runs and lowered right
                        ' after. Any change it causes in columns 30 to 32 therefore skips the
                        ' branch below that unchecks column 33.
                        Me._rotCheckAction = True
                        CalcRoomLoad(rowIdx, r)
                        Me._rotCheckAction = False
                    End If

                    ' When FsSvErrorArea is zero the check is skipped, and the colours and
                    ' FsSvLengthError stay as they were.
                    If r.FsSvErrorArea <> Decimal.Zero Then
                        ' The stored area goes through GetUnitArea before it is compared with
                        ' newValue, the value as entered in the cell.
                        Dim errorArea As Double = GetUnitArea(CDbl(r.FsSvErrorArea))

                        Dim cr As CellRange = _roomsGrid.GetCellRange(rowIdx, 12)
                        Dim err As NumericUpDownNoBeep = TryCast(cr.Style.Editor, NumericUpDownNoBeep)
                        ' Example: with a converted limit of 10 and an entry of 8, the cell and
                        ' its editor turn red with white text and FsSvLengthError is set. Entering
                        ' 10 or more restores black on white and clears the flag. Both the cell
                        ' style and the editor are coloured, so they match while the editor is
                        ' open.
                        If CDbl(newValue) < errorArea Then
                            cr.StyleNew.BackColor = Color.Red
                            cr.StyleNew.ForeColor = Color.White
                            r.FsSvLengthError = True
                            err.BackColor = Color.Red
                            err.ForeColor = Color.White
                        Else
                            cr.StyleNew.BackColor = Color.White
                            cr.StyleNew.ForeColor = Color.Black
                            r.FsSvLengthError = False
                            err.BackColor = Color.White
                            err.ForeColor = Color.Black
                        End If
                    End If
                End If
            ' Outside CalcRoomLoad, a change in these columns while ROT is checked unchecks column
            ' 33. While ROT is unchecked, column 33 is left alone.
            Case 30 To 32
                If Me._rotCheckAction = False Then
                    Dim useCheck As Boolean = _roomsGrid.GetCellCheck(rowIdx, RoomCols.ROT) = CheckEnum.Checked
                    If useCheck Then
                        Me._roomsGrid.SetCellCheck(rowIdx, 33, CheckEnum.Unchecked)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Handles the three ROT controls. When the text is cleared, Value is set to 0 and the text is
    ''' rewritten from it. The control then shows 0 instead of blank text, and Value and Text agree.
    ''' </summary>
    Private Sub RotNum_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _rotHeatingUpDown.TextChanged, _rotSensibleUpDown.TextChanged, _rotCoolUpDown.TextChanged
        Dim nup As NumericUpDown = DirectCast(sender, NumericUpDown)
        ' gridからnupに代入したときのチェック
        If nup.Text = String.Empty Then
            nup.Value = 0
            nup.Text = nup.Value.ToString()
        End If

    End Sub
    ''' <summary>
    ''' Validates a room-grid cell after any change. For limited columns it looks up limits as the
    ''' reset routines do, clamps the cell into them, and for the DB, WB and RH pairs recomputes the
    ''' partner cell. Non-numeric entries in those columns become 0. Columns 12 and 14 also refresh
    ''' density and R32 columns.
    ''' </summary>
    Private Sub RoomValueChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _roomsGrid.CellChanged
        ' Fixed header rows are ignored.
        If e.Row < _roomsGrid.Rows.Fixed Then Return

        ' These lookup inputs are gathered once for whichever column case runs below.
        Dim divType As FixedSystemDivision = GetSystemDivision()
        Dim taos As FixedOutdoorUnit = _activeSystem.GetTypicalFixedOutdoorUnit()
        Dim lo As LimitOverrides = _activeSystem.LimitOverrides
        Dim us As UnitSetting = _activeSystem.Document.UnitSetting
        Dim min As Decimal = Decimal.Zero
        Dim max As Decimal = Decimal.Zero

        Select Case CType(e.Col, RoomCols)
            Case RoomCols.DB
                Dim data As Object = _roomsGrid.GetData(e.Row, e.Col)
                If data IsNot Nothing AndAlso IsNumeric(data.ToString) Then
                    Dim newValue As Decimal = 0
                    ' This uses the same lookup and TCTC override as roomTabCoolingDBMinMaxReset,
                    ' so the clamp here matches the editor range.
                    FixedDatas.GetDesignConditionMinMax(
                        DesignConditionTypes.IndoorDBCooling,
                        Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, 0, Nothing, False)
                    Decimal.TryParse(CStr(data), newValue)

                    If Me._dxSelectCombo.Items.Count >= 1 AndAlso Me._dxSelectCombo.SelectedItem IsNot Nothing AndAlso Me._dxSelectCombo.SelectedItem = DxIFType.TCTC Then
                        ' DXタイプがTCTCの場合
                        Dim kitValue As Decimal() = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(Me.GetZoningTemperatureControlTCTC(), _hAmbient, Nothing)
                        min = kitValue(0)
                        max = kitValue(1)
                    End If

                    min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
                    max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)

                    ' Example: with converted limits of 10 and 24 and an entry of 30, the cell is
                    ' rewritten to 24 and newValue becomes 24. The RH below is then computed from
                    ' the clamped value, not the typed one.
                    If newValue < min Then
                        newValue = min
                        _roomsGrid.Item(e.Row, e.Col) = min
                    ElseIf max < newValue Then
                        newValue = max
                        _roomsGrid.Item(e.Row, e.Col) = max
                    End If

                    ' The flag is raised before column 6 is written. Any handler reached while it
                    ' is set skips its own recalculation instead of feeding the result back into
                    ' DB or WB. The same test also skips this step during a load.
                    If Me._calcTemp IsNot Nothing AndAlso Not Me._dataLoading Then
                        Me._dataLoading = True
                        ' Column 5 is read as the wet-bulb partner. Both temperatures go from user
                        ' units to base units before CalcRH. Its result goes into column 6
                        ' unconverted, because RH has no temperature unit.
                        Dim tWB As Decimal = CDec(_roomsGrid.GetData(e.Row, 5))

                        newValue = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, newValue)
                        tWB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, tWB)
                        Dim tRH As Decimal = Me._calcTemp.CalcRH(newValue, tWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
                        _roomsGrid.Item(e.Row, 6) = tRH
                        Me._dataLoading = False
                    End If
                Else
                    _roomsGrid.Item(e.Row, e.Col) = 0
                End If
            Case RoomCols.WB
                Dim data As Object = _roomsGrid.GetData(e.Row, e.Col)
                If data IsNot Nothing AndAlso IsNumeric(data.ToString) Then
                    Dim newValue As Decimal = 0

                    '2023/08/03 #2465【ACETシステム図】冷房WB１０℃～２４℃に修正_START

                    Dim designConditionAmbientDBCooling As Decimal = ' 外気条件-冷房DB(Single)
                    _activeSystem.OuterDesignCondition.DB.Cooling
                    ' The ambient DB for the wet-bulb limits is chosen the same way as in
                    ' roomTabCoolingWBMinMaxReset, so the cell clamp follows the live outdoor
                    ' value when the condition tab is shown.
                    If Me._propertyTab.TabPages.Contains(Me._conditionTabPage) Then
                        designConditionAmbientDBCooling = TextTools.GetNumValue(Me._outCoolDBNumeric, False) ' DBは変更可とする
                    End If

                    FixedDatas.GetDesignConditionMinMax(
                        DesignConditionTypes.IndoorWBCooling,
                        designConditionAmbientDBCooling, divType, taos, lo, us, min, max,
                        _hAmbient, 0, Nothing, False)
                    '2023/08/03 #2465【ACETシステム図】冷房WB１０℃～２４℃に修正_END

                    Decimal.TryParse(CStr(data), newValue)

                    ' Under TCTC, kit elements 2 and 3 replace the limits, which matches the
                    ' wet-bulb editor.
                    If Me._dxSelectCombo.Items.Count >= 1 AndAlso Me._dxSelectCombo.SelectedItem IsNot Nothing AndAlso Me._dxSelectCombo.SelectedItem = DxIFType.TCTC Then
                        ' DXタイプがTCTCの場合
                        Dim kitValue As Decimal() = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(Me.GetZoningTemperatureControlTCTC(), _hAmbient, Nothing)
                        min = kitValue(2)
                        max = kitValue(3)
                    End If

                    min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
                    max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)

                    If newValue < min Then
                        newValue = min
                        _roomsGrid.Item(e.Row, e.Col) = min
                    ElseIf max < newValue Then
                        newValue = max
                        _roomsGrid.Item(e.Row, e.Col) = max
                    End If
                    If Me._calcTemp IsNot Nothing AndAlso Not Me._dataLoading Then
                        Me._dataLoading = True
                        ' Column 4 is read as the dry-bulb partner. Both temperatures go to base
                        ' units before CalcRH writes the humidity to column 6.
                        Dim tDB As Decimal = CDec(_roomsGrid.GetData(e.Row, 4))

                        tDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, tDB)
                        newValue = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, newValue)
                        Dim tRH As Decimal = Me._calcTemp.CalcRH(tDB, newValue, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
                        _roomsGrid.Item(e.Row, 6) = tRH
                        Me._dataLoading = False
                    End If
                Else
                    _roomsGrid.Item(e.Row, e.Col) = 0
                End If
            Case RoomCols.RH
                Dim data As Object = _roomsGrid.GetData(e.Row, e.Col)
                If data IsNot Nothing AndAlso IsNumeric(data.ToString) Then
                    Dim newValue As Decimal = 0
                    ' RH limits are compared as returned, with no temperature conversion, and this
                    ' column has no TCTC override.
                    FixedDatas.GetDesignConditionMinMax(
                        DesignConditionTypes.IndoorRHCooling,
                        Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, 0, Nothing, False)
                    Decimal.TryParse(CStr(data), newValue)

                    If newValue < min Then
                        newValue = min
                        _roomsGrid.Item(e.Row, e.Col) = min
                    ElseIf max < newValue Then
                        newValue = max
                        _roomsGrid.Item(e.Row, e.Col) = max
                    End If

                    If Me._calcTemp IsNot Nothing AndAlso Not Me._dataLoading Then
                        Me._dataLoading = True
                        ' From the dry-bulb and the clamped RH, the wet-bulb is computed in base
                        ' units. It is converted back to the user unit before being written to
                        ' column 5, the reverse direction of the DB and WB cases.
                        Dim tDB As Decimal = CDec(_roomsGrid.GetData(e.Row, 4))
                        tDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, tDB)
                        Dim tWB As Decimal = Me._calcTemp.CalcWetBulb(tDB, newValue, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal)
                        _roomsGrid.Item(e.Row, 5) = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, tWB)
                        Me._dataLoading = False
                    End If
                Else
                    _roomsGrid.Item(e.Row, e.Col) = 0
                End If
            Case RoomCols.DBHeat
                Dim data As Object = _roomsGrid.GetData(e.Row, e.Col)
                If data IsNot Nothing AndAlso IsNumeric(data.ToString) Then
                    Dim newValue As Decimal = 0
                    ' Heating DB uses the same lookup, system argument and TCTC kit elements 4 and
                    ' 5 as roomTabHeatingDBMinMaxReset. Nothing is recomputed from it, so this
                    ' case ends after the clamp.
                    FixedDatas.GetDesignConditionMinMax(
                        DesignConditionTypes.IndoorDBHeating,
                        Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, 0, _activeSystem, False)
                    Decimal.TryParse(CStr(data), newValue)

                    If Me._dxSelectCombo.Items.Count >= 1 AndAlso Me._dxSelectCombo.SelectedItem IsNot Nothing AndAlso Me._dxSelectCombo.SelectedItem = DxIFType.TCTC Then
                        ' DXタイプがTCTCの場合
                        Dim kitValue As Decimal() = FixedDatas.GetTubingSystemUSeriesDxKitTemperature(Me.GetZoningTemperatureControlTCTC(), _hAmbient, Nothing)
                        min = kitValue(4)
                        max = kitValue(5)
                    End If

                    min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
                    max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)

                    If newValue < min Then
                        _roomsGrid.Item(e.Row, e.Col) = min
                    ElseIf max < newValue Then
                        _roomsGrid.Item(e.Row, e.Col) = max
                    End If
                Else
                    _roomsGrid.Item(e.Row, e.Col) = 0
                End If
            Case RoomCols.AFADB_C
                Dim data As Object = _roomsGrid.GetData(e.Row, e.Col)
                If data IsNot Nothing AndAlso IsNumeric(data.ToString) Then
                    Dim newValue As Decimal = 0
                    Decimal.TryParse(CStr(data), newValue)
                    ' Intake-air cooling DB is clamped without a TCTC override. Its wet-bulb
                    ' partner is read from column 9, and the derived RH is written to column 10.
                    FixedDatas.GetDesignConditionMinMax(
                        DesignConditionTypes.IntakeAirDBCooling,
                        Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, 0, Nothing, False)

                    min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
                    max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)

                    If newValue < min Then
                        newValue = min
                        _roomsGrid.Item(e.Row, e.Col) = min
                    ElseIf max < newValue Then
                        newValue = max
                        _roomsGrid.Item(e.Row, e.Col) = max
                    End If

                    If Me._calcTemp IsNot Nothing AndAlso Not Me._dataLoading Then
                        Me._dataLoading = True
                        Dim tWB As Decimal = CDec(_roomsGrid.GetData(e.Row, 9))

                        newValue = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, newValue)
                        tWB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, tWB)
                        Dim tRH As Decimal = Me._calcTemp.CalcRH(newValue, tWB, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
                        _roomsGrid.Item(e.Row, 10) = tRH
                        Me._dataLoading = False
                    End If
                Else
                    _roomsGrid.Item(e.Row, e.Col) = 0
                End If
            Case RoomCols.AFAWB
                Dim data As Object = _roomsGrid.GetData(e.Row, e.Col)
                If data IsNot Nothing AndAlso IsNumeric(data.ToString) Then
                    Dim newValue As Decimal = 0
                    Decimal.TryParse(CStr(data), newValue)
                    ' Intake-air wet-bulb mirrors the intake DB case. It reads the dry-bulb from
                    ' column 8 and writes the RH to column 10.
                    FixedDatas.GetDesignConditionMinMax(
                        DesignConditionTypes.IntakeAirWBCooling,
                        Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, 0, Nothing, False)

                    min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
                    max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)

                    If newValue < min Then
                        newValue = min
                        _roomsGrid.Item(e.Row, e.Col) = min
                    ElseIf max < newValue Then
                        newValue = max
                        _roomsGrid.Item(e.Row, e.Col) = max
                    End If

                    If Me._calcTemp IsNot Nothing AndAlso Not Me._dataLoading Then
                        Me._dataLoading = True
                        Dim tDB As Decimal = CDec(_roomsGrid.GetData(e.Row, 8))

                        tDB = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, tDB)
                        newValue = CurrentDocument.UnitSetting.UnitToBaseUnit(PhysicalUnitType.Temperature, newValue)
                        Dim tRH As Decimal = Me._calcTemp.CalcRH(tDB, newValue, CalcTemperature.RHKind.Cool, CalcTemperature.RHType.Internal, False)
                        _roomsGrid.Item(e.Row, 10) = tRH
                        Me._dataLoading = False
                    End If
                Else
                    _roomsGrid.Item(e.Row, e.Col) = 0
                End If
            Case RoomCols.AFARH
                Dim data As Object = _roomsGrid.GetData(e.Row, e.Col)
                If data IsNot Nothing AndAlso IsNumeric(data.ToString) Then
                    Dim newValue As Decimal = 0
                    Decimal.TryParse(CStr(data), newValue)
                    ' Intake-air RH is clamped against the limits as returned, with no unit
                    ' conversion and no derived cell.
                    FixedDatas.GetDesignConditionMinMax(
                        DesignConditionTypes.IntakeAirRHCooling,
                        Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, 0, Nothing, False)
                    If newValue < min Then
                        _roomsGrid.Item(e.Row, e.Col) = min
                    ElseIf max < newValue Then
                        _roomsGrid.Item(e.Row, e.Col) = max
                    End If
                Else
                    _roomsGrid.Item(e.Row, e.Col) = 0
                End If
            Case RoomCols.AFADB_H
                Dim data As Object = _roomsGrid.GetData(e.Row, e.Col)
                If data IsNot Nothing AndAlso IsNumeric(data.ToString) Then
                    Dim newValue As Decimal = 0
                    FixedDatas.GetDesignConditionMinMax(
                        DesignConditionTypes.IntakeAirDBHeating,
                        Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, 0, Nothing, False)
                    ' When the system applies the new U-type logic, the lookup is repeated with
                    ' the control-board count in place of 0. That second result overwrites the
                    ' first min and max.
                    If _activeSystem IsNot Nothing AndAlso _activeSystem.ApplyUTypeAFA_NewLogic Then
                        FixedDatas.GetDesignConditionMinMax(
                            DesignConditionTypes.IntakeAirDBHeating,
                            Decimal.Zero, divType, taos, lo, us, min, max, _hAmbient, _activeSystem.ControlBoardCount(False), Nothing, False)
                    End If
                    Decimal.TryParse(CStr(data), newValue)
                    min = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, min)
                    max = CurrentDocument.UnitSetting.BaseUnitToUnit(PhysicalUnitType.Temperature, max)

                    If newValue < min Then
                        _roomsGrid.Item(e.Row, e.Col) = min
                    ElseIf max < newValue Then
                        _roomsGrid.Item(e.Row, e.Col) = max
                    End If
                Else
                    _roomsGrid.Item(e.Row, e.Col) = 0
                End If
            Case RoomCols.SafetyMeasurement
                ' User data is cleared first, so a value that is not an Integer leaves no stale
                ' R32SafetyMeasurements behind. An Integer, 0 included, is stored as that enum
                ' before the R32 columns are recalculated.
                _roomsGrid.SetUserData(e.Row, e.Col, Nothing)
                Dim data As Object = _roomsGrid.GetData(e.Row, e.Col)
                If data IsNot Nothing AndAlso TypeOf data Is Integer Then '新しい仕様ではfalse(=0)がある
                    _roomsGrid.SetUserData(e.Row, e.Col, CType(CInt(data), R32SafetyMeasurements))
                End If
                ReCalcR32Columns(e.Row)
            Case RoomCols.Room
                ' A non-empty room name is copied into the room's R32 information, which is
                ' reached through the Room object kept as user data in the ROT column.
                If _roomsGrid.Item(e.Row, e.Col) <> "" Then
                    Dim r As Room = TryCast(_roomsGrid.GetUserData(e.Row, RoomCols.ROT), Room)
                    If r IsNot Nothing AndAlso r.R32Information IsNot Nothing Then
                        r.R32Information.SetRoomName(CStr(_roomsGrid.Item(e.Row, e.Col)))
                    End If
                End If
            ' Floor edits fall through with no action.
            Case RoomCols.Floor
        End Select

        ' After any change to column 12 or 14, the density column is refreshed. The row's R32
        ' recalculation is skipped while data is loading.
        If e.Col = 12 OrElse e.Col = 14 Then
            UpdateRoomDensityColumn()
            If Not Me._dataLoading Then
                ReCalcR32Columns(e.Row)
            End If
        End If
    End Sub

End Class
