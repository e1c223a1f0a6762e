' Sets up the Room tab of the file-property dialog: a two-row-header C1FlexGrid with one data row
' per active room, merged group captions, per-column formats and numeric spin editors.
' roomTabInitialize first works out the refrigerant flags from the active system and its system
' division. Those flags then decide whether the graph button shows and how many decimals the Area
' column and its editor use. Cooling dry-bulb, wet-bulb and heating dry-bulb styles are kept in
' fields, and their limits come from separate reset methods. The Area and install-height editors
' are built by small factory functions.
Imports C1.Win.C1FlexGrid
Imports ST.Common
Imports ST.Common.Math
Imports ST.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.FileProperty

Partial Public Class FileProperty
    Inherits DialogBaseBase

#Region "Room情報"

    ''' <summary>
    ''' Must run after _activeSystem and _activeRooms are set, because the row count, the unit
    ''' captions and the refrigerant flags are all read from them. It must also run before the grid
    ''' is used, since column indexes come from the RoomCols and R32Cols enums.
    ''' </summary>
    Private Sub roomTabInitialize()
        ' Enter does nothing in the grid, so it neither moves the cursor nor starts an edit.
        _roomsGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.None

        Dim _systemDivision As FixedSystemDivision = GetSystemDivision()

        ' If either the system or its division is missing, both flags keep whatever values they
        ' already had.
        If _activeSystem IsNot Nothing AndAlso _systemDivision IsNot Nothing Then
            _isR32VRF = _activeSystem.IsVRF AndAlso _systemDivision.RefrigerantType = RefrigerantTypeKeys.R32
            _isR454B = _activeSystem.IsVRF AndAlso _systemDivision.RefrigerantType = RefrigerantTypeKeys.R454B
        End If

        _showGraphButton.Visible = _isR32VRF
        ' In the North America region the R454B flag decides the graph button's visibility,
        ' replacing the R32 result from the line above.
        If GetBuildRegionKey() = FirstRegionKeys.NorthAmerica Then
            _showGraphButton.Visible = _isR454B
        End If

        With _roomsGrid
            ' The enum member Last gives the column count, so any new RoomCols member has to be
            ' declared before Last.
            .Cols.Count = RoomCols.Last
            .Cols.Frozen = 2
            ' Frozen cells get the normal background, so the locked columns look like data cells
            ' rather than headers.
            .Styles.Frozen.BackColor = .Styles.Normal.BackColor
            .AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.Columns
            ' Row 0 holds the group captions (Rows.Fixed - 2) and row 1 the column captions
            ' (Rows.Fixed - 1). With 3 active rooms the grid has 5 rows.
            .Rows.Fixed = 2
            .Font = New Font("Arial", 9)
            .Rows.Count = .Rows.Fixed + _activeRooms.Count

            ' A shared caption style with centred text and ellipsis trimming, applied to every
            ' merged header range below.
            Dim tmpStyle As C1.Win.C1FlexGrid.CellStyle = .Styles.Add("tmp")
            tmpStyle.Trimming = StringTrimming.EllipsisCharacter
            tmpStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

            ' Custom merging means only the ranges added to MergedRanges are merged; other cells
            ' stay separate.
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

            Dim cellRange As New C1.Win.C1FlexGrid.CellRange
            ' This range gets the caption style and is merged, but no text is set on it here.
            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.button, row2:=.Rows.Fixed - 2, col2:=RoomCols.Volume)
            cellRange.Style = tmpStyle

            .MergedRanges.Add(cellRange)

            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.DB, row2:=.Rows.Fixed - 2, col2:=RoomCols.RH)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0147") '室寸法

            .MergedRanges.Add(cellRange)

            ' A single-column range needs no merge entry. Setting Data writes the caption straight
            ' into that one cell in row 0.
            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.DBHeat, row2:=.Rows.Fixed - 2, col2:=RoomCols.DBHeat)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0151") '容積

            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.AFADB_C, row2:=.Rows.Fixed - 2, col2:=RoomCols.afaRH)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0027F0011") & " " & getString("D0005F0147") '天井高さ  

            .MergedRanges.Add(cellRange)

            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.AFADB_H, row2:=.Rows.Fixed - 2, col2:=RoomCols.AFADB_H)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0151") '容積

            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.Area, row2:=.Rows.Fixed - 2, col2:=RoomCols.Volume)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0152") '室内条件
            .MergedRanges.Add(cellRange)

            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.RoomHeight, row2:=.Rows.Fixed - 2, col2:=RoomCols.LessThan2_2m)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0228") '許容範囲
            .MergedRanges.Add(cellRange)

            ' These two columns keep their group caption and merged header but start hidden.
            .Cols(RoomCols.RoomHeight).Visible = False
            .Cols(RoomCols.LessThan2_2m).Visible = False

            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.RoomLocation, row2:=.Rows.Fixed - 2, col2:=RoomCols.Venti_Check)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0192") 'VRF計算用
            .MergedRanges.Add(cellRange)

            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.Area_A, row2:=.Rows.Fixed - 2, col2:=RoomCols.Area_C)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0193") 'ﾊｯﾁの取り扱い
            .MergedRanges.Add(cellRange)

            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.GraphArea, row2:=.Rows.Fixed - 2, col2:=RoomCols.SafetyMeasurement)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0201") 'ﾙｰﾑｴｱｺﾝの納品条件
            .MergedRanges.Add(cellRange)

            Dim activeSetting As UnitSetting = _activeSystem.Document.UnitSetting

            ' This range spans both fixed rows (0 to 1), so the density caption fills the full
            ' header height. The vbCrLf puts the density unit on a second line.
            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.RoomDensity, row2:=.Rows.Fixed - 1, col2:=RoomCols.RoomDensity)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0187") & vbCrLf & "(" & activeSetting.LimitDensityUnit & ")" '許容冷媒密度
            .MergedRanges.Add(cellRange)

            ' The load caption carries the document's capacity unit in brackets, taken from the
            ' current document's unit settings.
            cellRange = .GetCellRange(row1:=.Rows.Fixed - 2, col1:=RoomCols.LoadCool, row2:=.Rows.Fixed - 2, col2:=RoomCols.ROT)
            cellRange.Style = tmpStyle
            cellRange.Data = getString("D0005F0155") & "(" & CurrentDocument.UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Capacity)) & ")"

            .MergedRanges.Add(cellRange)

            Dim tmpCellRange As C1.Win.C1FlexGrid.CellRange = New C1.Win.C1FlexGrid.CellRange
            ' Fills the row-1 captions. Four keys merge their caption across their own column
            ' through the companion check column. Columns from Area_A to SafetyMeasurement take
            ' the stored value as literal text. Every other key is treated as a resource key and
            ' resolved with getString. Select Case takes the first case that matches.
            For Each val As KeyValuePair(Of RoomCols, String) In _roomStrKey
                .SetCellStyle(1, val.Key, tmpStyle)

                Select Case val.Key
                    Case RoomCols.RoomHeight
                        tmpCellRange = .GetCellRange(1, RoomCols.RoomHeight, 1, RoomCols.LessThan2_2m)
                        tmpCellRange.Data = val.Value
                        .MergedRanges.Add(tmpCellRange)
                    Case RoomCols.RoomLocation
                        tmpCellRange = .GetCellRange(1, RoomCols.RoomLocation, 1, RoomCols.RoomLoc_Check)
                        tmpCellRange.Data = val.Value
                        .MergedRanges.Add(tmpCellRange)
                    Case RoomCols.MoveOfPeple
                        tmpCellRange = .GetCellRange(1, RoomCols.MoveOfPeple, 1, RoomCols.MoveRestricted)
                        tmpCellRange.Data = val.Value
                        .MergedRanges.Add(tmpCellRange)
                    Case RoomCols.Ventilation
                        tmpCellRange = .GetCellRange(1, RoomCols.Ventilation, 1, RoomCols.Venti_Check)
                        tmpCellRange.Data = val.Value
                        .MergedRanges.Add(tmpCellRange)
                    Case RoomCols.Area_A To RoomCols.SafetyMeasurement
                        .Item(1, val.Key) = val.Value
                    Case Else
                        .Item(1, val.Key) = getString(val.Value)

                End Select
            Next

            ' Overwrites the row-1 caption over the button and Room columns with one merged cell.
            ' This relies on _roomStrKey holding an entry for RoomCols.Room.
            cellRange = .GetCellRange(row1:=1, col1:=RoomCols.button, row2:=1, col2:=RoomCols.Room)
            cellRange.Style = tmpStyle
            cellRange.Data = getString(_roomStrKey(RoomCols.Room))
            .MergedRanges.Add(cellRange)

            .Cols(RoomCols.Room).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

            ' A ComboList of "..." gives the button column an ellipsis button while a cell is
            ' being edited, instead of a drop-down list.
            .Cols(RoomCols.button).ComboList = "..."
            .Cols(RoomCols.button).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .Cols(RoomCols.button).ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.WhenEditing

            .Cols(RoomCols.Volume).ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.WhenEditing

            ' InterceptArrowKeys = False means the up and down arrows no longer step the value.
            ' The limits for this editor are set by the reset call below, not inline.
            Dim editCoolingDB As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9), .DecimalPlaces = 1, .InterceptArrowKeys = False}
            ' The style is stored in a field rather than a local, apparently so its limits can be
            ' reset again after initialisation.
            colCoolingDB = .Styles.Add("CoolingDB")
            colCoolingDB.ForeColor = Color.Blue
            colCoolingDB.Editor = editCoolingDB
            roomTabCoolingDBMinMaxReset()

            AddHandler editCoolingDB.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editCoolingDB.Click, AddressOf ControlEnter
            AddHandler editCoolingDB.ValueChanged, AddressOf _numericUpDown_ValueChanged
            AddHandler editCoolingDB.KeyDown, AddressOf RoomNumeric_KeyDown

            Dim editCoolingWB As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9), .DecimalPlaces = 1, .InterceptArrowKeys = False}
            colCoolingWB = .Styles.Add("CoolingWB")
            colCoolingWB.ForeColor = Color.Blue
            colCoolingWB.Editor = editCoolingWB
            roomTabCoolingWBMinMaxReset()

            AddHandler editCoolingWB.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editCoolingWB.Click, AddressOf ControlEnter
            AddHandler editCoolingWB.ValueChanged, AddressOf _numericUpDown_ValueChanged
            AddHandler editCoolingWB.KeyDown, AddressOf RoomNumeric_KeyDown

            ' Relative humidity is entered as a whole number from 0 to 999, which matches the "0"
            ' column format set further down.
            Dim editcoolingRH As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9), .DecimalPlaces = 0, .Minimum = 0, .Maximum = 999, .InterceptArrowKeys = False}
            Dim styleCoolingRh As CellStyle = .Styles.Add("CoolingRH")
            styleCoolingRh.ForeColor = Color.Blue
            styleCoolingRh.Editor = editcoolingRH

            AddHandler editcoolingRH.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editcoolingRH.Click, AddressOf ControlEnter
            AddHandler editcoolingRH.ValueChanged, AddressOf _numericUpDown_ValueChanged
            AddHandler editcoolingRH.KeyDown, AddressOf RoomNumeric_KeyDown

            SetNumericUpDownMaxLength(editcoolingRH, 0)

            ' Unlike the cooling editors, no ValueChanged handler is attached to the heating
            ' dry-bulb editor.
            Dim editHeatingDB As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9), .DecimalPlaces = 1, .InterceptArrowKeys = False}
            colHeatingDB = .Styles.Add("HeatingDB")
            colHeatingDB.ForeColor = Color.Red
            colHeatingDB.Editor = editHeatingDB
            roomTabHeatingDBMinMaxReset()

            AddHandler editHeatingDB.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editHeatingDB.Click, AddressOf ControlEnter
            AddHandler editHeatingDB.KeyDown, AddressOf RoomNumeric_KeyDown

            ' Whole-number limits for the AFA cooling dry-bulb, wet-bulb and humidity and the
            ' heating dry-bulb editors come from the Minimum/Maximum values written here. Their
            ' columns use the format "0" to match.
            Dim editafaCDB As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9),
                .DecimalPlaces = 0, .Minimum = 19, .Maximum = 52, .InterceptArrowKeys = False}
            Dim styleafaCDB As CellStyle = .Styles.Add("afaCDB")
            styleafaCDB.ForeColor = Color.Blue
            styleafaCDB.Editor = editafaCDB
            AddHandler editafaCDB.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editafaCDB.Click, AddressOf ControlEnter
            AddHandler editafaCDB.ValueChanged, AddressOf _numericUpDown_ValueChanged
            AddHandler editafaCDB.KeyDown, AddressOf RoomNumeric_KeyDown

            Dim editafaCWB As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9),
                .DecimalPlaces = 0, .Minimum = 15, .Maximum = 32, .InterceptArrowKeys = False}
            Dim styleafaCWB As CellStyle = .Styles.Add("afaCWB")
            styleafaCWB.ForeColor = Color.Blue
            styleafaCWB.Editor = editafaCWB
            AddHandler editafaCWB.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editafaCWB.Click, AddressOf ControlEnter
            AddHandler editafaCWB.ValueChanged, AddressOf _numericUpDown_ValueChanged
            AddHandler editafaCWB.KeyDown, AddressOf RoomNumeric_KeyDown

            Dim editafaRH As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9),
                .DecimalPlaces = 0, .Minimum = 25, .Maximum = 90, .InterceptArrowKeys = False}
            Dim styleafaRH As CellStyle = .Styles.Add("afaRH")
            styleafaRH.ForeColor = Color.Blue
            styleafaRH.Editor = editafaRH
            AddHandler editafaRH.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editafaRH.Click, AddressOf ControlEnter
            AddHandler editafaRH.ValueChanged, AddressOf _numericUpDown_ValueChanged
            AddHandler editafaRH.KeyDown, AddressOf RoomNumeric_KeyDown

            SetNumericUpDownMaxLength(editafaRH, 0)

            Dim editafaHDB As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9), .DecimalPlaces = 0, .Minimum = -10, .Maximum = 15, .InterceptArrowKeys = False}
            Dim styleafaHDB As CellStyle = .Styles.Add("afaHDB")
            styleafaHDB.ForeColor = Color.Red
            styleafaHDB.Editor = editafaHDB
            AddHandler editafaHDB.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editafaHDB.Click, AddressOf ControlEnter
            AddHandler editafaHDB.KeyDown, AddressOf RoomNumeric_KeyDown

            ' Room-load editors take 0 to 99999 with two decimals. The cooling, sensible and
            ' heating load columns all share this one style and editor. Edits go to
            ' LoadNumeic_ValueChanged rather than the temperature handler.
            Dim editRoomLoad As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9), .DecimalPlaces = 2, .Minimum = 0, .Maximum = 99999, .InterceptArrowKeys = False}
            Dim styleRoomLoad As CellStyle = .Styles.Add("RoomLoad")
            styleRoomLoad.Editor = editRoomLoad
            AddHandler editRoomLoad.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editRoomLoad.Click, AddressOf ControlEnter
            AddHandler editRoomLoad.ValueChanged, AddressOf LoadNumeic_ValueChanged
            AddHandler editRoomLoad.KeyDown, AddressOf RoomNumeric_KeyDown
            SetNumericUpDownMaxLength(editRoomLoad, 0)

            ' Catch-all editor (0 to 999999, two decimals), used only by the Volume column below.
            Dim editDefault As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9), .DecimalPlaces = 2, .Minimum = 0, .Maximum = 999999, .InterceptArrowKeys = False}
            Dim styleDefault As CellStyle = .Styles.Add("Other")
            styleDefault.Editor = editDefault
            AddHandler editDefault.MouseWheel, AddressOf NumericUD_Mousewheel
            AddHandler editDefault.Click, AddressOf ControlEnter
            AddHandler editDefault.KeyDown, AddressOf RoomNumeric_KeyDown
            SetNumericUpDownMaxLength(editDefault, 0)

            Dim styleArea As CellStyle = .Styles.Add("Area")
            ' The Area editor's decimal places depend on _isR32VRF, so it is built here after the
            ' flags have been computed.
            styleArea.Editor = MakeAreaNumEditor()

            Dim styleinstallHeight As CellStyle = .Styles.Add("InstallHeight")
            styleinstallHeight.Editor = MakeInstallHeightNumEditor()

            .Cols(RoomCols.DB).Style = colCoolingDB
            .Cols(RoomCols.WB).Style = colCoolingWB
            .Cols(RoomCols.RH).Style = styleCoolingRh
            .Cols(RoomCols.DBHeat).Style = colHeatingDB
            .Cols(RoomCols.AFADB_C).Style = styleafaCDB
            .Cols(RoomCols.AFAWB).Style = styleafaCWB
            .Cols(RoomCols.afaRH).Style = styleafaRH
            .Cols(RoomCols.AFADB_H).Style = styleafaHDB
            .Cols(RoomCols.Area).Style = styleArea
            .Cols(RoomCols.InstallHeight).Style = styleinstallHeight
            .Cols(RoomCols.Volume).Style = styleDefault
            .Cols(RoomCols.LoadCool).Style = styleRoomLoad
            .Cols(RoomCols.LoadSens).Style = styleRoomLoad
            .Cols(RoomCols.LoadHeat).Style = styleRoomLoad


            ' Covers every column from DB to Volume by enum order: values are right-aligned and
            ' stored as Decimal. A format is chosen per column, with the first matching case
            ' winning. For example, Area shows "0" when _isR32VRF is set and "0.00" otherwise,
            ' matching the decimals of its editor.
            For cnt As RoomCols = RoomCols.DB To RoomCols.Volume
                .Cols(cnt).TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
                .Cols(cnt).DataType = GetType(Decimal)

                Select Case cnt
                    Case RoomCols.RH
                        .Cols(cnt).Format = "0"

                    Case RoomCols.Area
                        If _isR32VRF Then
                            .Cols(cnt).Format = "0"
                        Else
                            .Cols(cnt).Format = "0.00"
                        End If

                    Case RoomCols.InstallHeight
                        .Cols(cnt).Format = "0.0"
                    Case RoomCols.Volume
                        .Cols(cnt).Format = "0.00"
                    ' This range relies on the AFA columns being declared one after another
                    ' between AFADB_C and AFADB_H in RoomCols.
                    Case RoomCols.AFADB_C To RoomCols.AFADB_H
                        .Cols(cnt).Format = "0"
                    Case Else
                        .Cols(cnt).Format = "0.0"
                End Select
            Next

            ' R32Cols values are used directly as grid column indexes, so they must line up with
            ' the matching RoomCols positions.
            For cnt As R32Cols = R32Cols.RoomHeight To R32Cols.GraphArea
                If cnt = R32Cols.SafetyEquipment Then
                    .Cols(cnt).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                Else
                    .Cols(cnt).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                End If

                .Cols(cnt).StyleNew.Trimming = StringTrimming.EllipsisCharacter
                Select Case cnt
                    Case R32Cols.RoomHeight
                        .Cols(cnt).Width = 90
                    Case R32Cols.LessThan2_2m
                        ' Boolean columns are drawn as check boxes. The narrow width of 22 fits
                        ' just the box.
                        .Cols(cnt).DataType = GetType(Boolean)

                        .Cols(cnt).Width = 22
                    Case R32Cols.RoomLocation
                        .Cols(cnt).Width = 90

                    Case R32Cols.RoomLoc_Check
                        .Cols(cnt).DataType = GetType(Boolean)

                        .Cols(cnt).Width = 22
                    Case R32Cols.MoveOfPeple
                        .Cols(cnt).Width = 100
                    Case R32Cols.MoveRestricted
                        .Cols(cnt).DataType = GetType(Boolean)
                        .Cols(cnt).Width = 22
                    Case R32Cols.GraphArea
                        .Cols(cnt).Width = 48
                    Case Else
                        ' Columns without a fixed width are sized to their current content.
                        .AutoSizeCol(cnt)
                End Select
            Next

            .Cols(RoomCols.RoomDensity).AllowEditing = False
            .Cols(RoomCols.ROT).DataType = GetType(Boolean)
            ' With rooms present, the cursor starts on the first data row. With no rooms it sits
            ' on the last header row, since there is no data row to select.
            If _activeRooms.Any Then
                .Row = .Rows.Fixed
            Else
                .Row = .Rows.Fixed - 1
            End If

            ' Column index 2 is the first column to the right of the two frozen columns.
            .Col = 2

            ' The density column and the R32 columns are filled before the auto-size calls below,
            ' so the widths fit the final content.
            UpdateRoomDensityColumn()

            R32RoomColumnSet()
            .AutoSizeCol(RoomCols.RoomDensity)
            .AutoSizeCol(RoomCols.LoadCool)
            .AutoSizeCol(RoomCols.LoadSens)
            .AutoSizeCol(RoomCols.LoadHeat)
            .AutoSizeCol(RoomCols.ROT)

            ' 手動入力を選択済み

            _roomManualOrderCheckBox.Checked = True

            ' Ordering buttons are enabled to match the manual-order check box set just above.
            _roomOrderUpButton.Enabled = True
            _roomOrderDownButton.Enabled = True

            ' The handler is attached after Checked is set to True, so that assignment does not
            ' trigger this subscription.
            AddHandler _roomManualOrderCheckBox.CheckedChanged, AddressOf _roomManualOrderCheckBox_CheckedChanged

            ' AutoResize is switched on only after all setup is done.
            .AutoResize = True
        End With
    End Sub

    Private Sub SetRoomLocationColWidth()
    End Sub

    Private Sub SetSafetyEquipmentColWidth()

        ' Sizes the safety-equipment column to its current content, using the R32Cols value as the
        ' column index.
        _roomsGrid.AutoSizeCol(R32Cols.SafetyEquipment)
    End Sub
    ''' <summary>
    ''' Builds the Area spin editor. It has 0 decimals when _isR32VRF is set and 2 otherwise, with a
    ''' range from 0 to 999999. Value changes go to LoadNumeic_ValueChanged.
    ''' </summary>
    Private Function MakeAreaNumEditor() As NumericUpDownNoBeep
        Dim editArea As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9)}
        editArea.DecimalPlaces = If(_isR32VRF, 0, 2)
        editArea.Minimum = CDec(0)
        editArea.Maximum = 999999
        editArea.InterceptArrowKeys = False
        AddHandler editArea.MouseWheel, AddressOf NumericUD_Mousewheel
        AddHandler editArea.Click, AddressOf ControlEnter
        AddHandler editArea.ValueChanged, AddressOf LoadNumeic_ValueChanged
        AddHandler editArea.KeyDown, AddressOf RoomNumeric_KeyDown
        SetNumericUpDownMaxLength(editArea, 0)
        Return editArea
    End Function

    ''' <summary>
    ''' Builds the install-height editor, limited to 0.0 to 9.9 with one decimal to match the
    ''' column's "0.0" format. Value changes go to LoadNumeic_ValueChanged.
    ''' </summary>
    Private Function MakeInstallHeightNumEditor() As NumericUpDownNoBeep
        Dim editInstallHeight As New NumericUpDownNoBeep With {.Increment = 1, .Font = New Font("Arial", 9),
                        .DecimalPlaces = 1, .Minimum = CDec(0), .Maximum = CDec(9.9), .InterceptArrowKeys = False}

        AddHandler editInstallHeight.MouseWheel, AddressOf NumericUD_Mousewheel
        AddHandler editInstallHeight.Click, AddressOf ControlEnter
        AddHandler editInstallHeight.ValueChanged, AddressOf LoadNumeic_ValueChanged
        AddHandler editInstallHeight.KeyDown, AddressOf RoomNumeric_KeyDown
        SetNumericUpDownMaxLength(editInstallHeight, 0)
        Return editInstallHeight
    End Function

#End Region 'Room情報


End Class
