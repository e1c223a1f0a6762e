' Sets up and refreshes the room list grid of the file property dialog. roomGlidInithial fills
' _roomStrKey, which maps each room column either to a resource key or to header text that is
' already translated, and prepares the grids for high DPI. R32RoomColumnSet then resolves the key
' entries into unit-bearing header text in row 1, sizes the columns and decides which R32 columns
' are visible and editable from _isR32VRF. ReCalcR32Columns reads one room row into a
' TypingR32Info, has that row's Room recompute its R32 results, and writes them back into the
' result columns by fixed column index.
Imports Belnedex.Utilities
Imports Belnedex.Windows.Forms
Imports System.Text
Imports MultiLanguageUtility
Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FileProperty
    Inherits DialogBaseBase

    ''' <summary>
    ''' Must run before R32RoomColumnSet, which looks up _roomStrKey for the columns from DB to 14.
    ''' </summary>
    Private Sub roomGlidInithial()

        ' The dictionary is rebuilt on each call, so Add cannot hit a duplicate key left from an
        ' earlier run.
        _roomStrKey = New Dictionary(Of RoomCols, String)
        _roomStrKey.Add(RoomCols.Room, "D0005F0145")
        _roomStrKey.Add(RoomCols.Floor, "D0005F0146")
        _roomStrKey.Add(RoomCols.DB, "D0005F0148")
        _roomStrKey.Add(RoomCols.WB, "D0005F0149")
        _roomStrKey.Add(RoomCols.RH, "D0005F0150")
        'DBユニット入力用に追加
        _roomStrKey.Add(RoomCols.DBHeat, "D0005F0148")
        ' The heating and AFA temperature and humidity columns reuse the DB, WB and RH keys, so
        ' they get the same labels.
        _roomStrKey.Add(RoomCols.AFADB_C, "D0005F0148")
        _roomStrKey.Add(RoomCols.AFAWB, "D0005F0149")
        _roomStrKey.Add(RoomCols.AFARH, "D0005F0150")
        _roomStrKey.Add(RoomCols.AFADB_H, "D0005F0148")
        '-----

        _roomStrKey.Add(RoomCols.Area, "D0005F0153")
        _roomStrKey.Add(RoomCols.InstallHeight, "D0005F0230")
        _roomStrKey.Add(RoomCols.Volume, "D0005F0154")
        ' Entries from here on hold translated text rather than a key, so they must not be passed
        ' through getString again.
        Dim roomheightText As String = getString("D0005F0229")
        ' The "$1" placeholder in the room-height label is filled with the 2.2m threshold.
        If roomheightText.Contains("$1") Then
            roomheightText = roomheightText.Replace("$1", "2.2m")
        End If

        _roomStrKey.Add(RoomCols.RoomHeight, roomheightText)
        _lessThan2_2mLabel = "< 2.2m"

        _roomStrKey.Add(RoomCols.RoomLocation, getString("D0005F0194"))
        _roomStrKey.Add(RoomCols.Ventilation, getString("D0005F0231"))

        _roomStrKey.Add(RoomCols.Area_A, getString("D0005F0195") + vbCrLf + getString("D0005F0196"))
        _roomStrKey.Add(RoomCols.Area_B, getString("D0005F0197") + vbCrLf + getString("D0005F0198"))
        _roomStrKey.Add(RoomCols.Area_C, getString("D0005F0199") + vbCrLf + getString("D0005F0200"))
        ' Spaces in the graph-area label become line breaks, which stacks each word on its own
        ' line in the header cell.
        _roomStrKey.Add(RoomCols.GraphArea, getString("D0005F0202").Replace(" ", vbCrLf))
        _roomStrKey.Add(RoomCols.SafetyEquipment, getString("D0005F0191"))
        _roomStrKey.Add(RoomCols.SafetyMeasurement, getString("D0005F0203"))

        _roomStrKey.Add(RoomCols.RoomDensity, "D0005F0187")
        _roomStrKey.Add(RoomCols.LoadCool, "D0005F0147")
        _roomStrKey.Add(RoomCols.LoadSens, "D0005F0156")
        _roomStrKey.Add(RoomCols.LoadHeat, "D0005F0151")
        '　　ROT
        _roomStrKey.Add(RoomCols.ROT, "D0005F0157")

        '部屋活動頻度
        _roomStrKey.Add(RoomCols.MoveOfPeple, getString("D0005F0225"))
        ' Kept in a field rather than the dictionary, for use outside the header row.
        _moveOfPepleLabel = getString("D0005F0226")

        HighDpiInitialize.InitFlexGrid(_roomsGrid)
        ' Long text in columns 2 and 3 is cut off with an ellipsis instead of wrapping.
        _roomsGrid.Cols(2).StyleNew.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        _roomsGrid.Cols(3).StyleNew.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        HighDpiInitialize.InitFlexGrid(_floorsGrid)
        HighDpiInitialize.InitFlexGrid(_unitSettiongControl1.grid)

    End Sub


    ''' <summary>
    ''' Header row 1 is taller in R32 VRF mode because the unit goes on a second line of the header.
    ''' </summary>
    Private Sub R32RoomColumnSet()
        Dim unitCharInfoHeight As Integer
        If _isR32VRF = True Then
            unitCharInfoHeight = 32
        Else
            unitCharInfoHeight = 18
        End If
        ' The base height of 32 or 18 is scaled to the current DPI before it is applied.
        unitCharInfoHeight = HighDpiInitialize.GetEnvDpiPixel(unitCharInfoHeight)
        _roomsGrid.Rows(1).Height = unitCharInfoHeight
        ' vrfUnitPlaceString is a line break in R32 VRF mode and empty otherwise, so the unit
        ' either wraps below the label or follows it on the same line.
        Dim vrfUnitPlaceString As String = If(_isR32VRF = True, vbCr & vbLf, "")

        ' Walks the column indices from DB up to 14. Only the cases listed below get header text;
        ' every column in the range is auto-sized.
        For c As RoomCols = RoomCols.DB To CType(14, RoomCols)
            Select Case c
                Case RoomCols.DB, RoomCols.WB, RoomCols.DBHeat, RoomCols.AFADB_C, RoomCols.AFAWB, RoomCols.AFADB_H
                    ' Temperature headers show the document's current temperature unit in
                    ' parentheses.
                    _roomsGrid(1, CInt(c)) = getString(_roomStrKey(c)) + vrfUnitPlaceString & "(" & UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Temperature)) & ")"
                Case RoomCols.Area
                    ' Area and volume units are chosen from the length unit: feet gives ft² and
                    ' ft³, anything else gives m² and m³.
                    If CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Length) = GlobalModule.PhysicalUnit.feet Then
                        _roomsGrid(1, CInt(c)) = getString(_roomStrKey(c)) + vrfUnitPlaceString & "(ft²)"
                    Else
                        _roomsGrid(1, CInt(c)) = getString(_roomStrKey(c)) + vrfUnitPlaceString & "(m²)"
                    End If
                Case RoomCols.InstallHeight
                    _roomsGrid(1, CInt(c)) = getString(_roomStrKey(c)) + vrfUnitPlaceString & "(" & UnitSetting.PhysicalUnitLongText(CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Length)) & ")"
                Case RoomCols.Volume
                    If CurrentDocument.UnitSetting.GetUnitType(GlobalModule.PhysicalUnitType.Length) = GlobalModule.PhysicalUnit.feet Then
                        _roomsGrid(1, CInt(c)) = getString(_roomStrKey(c)) + vrfUnitPlaceString & "(ft³)"
                    Else
                        _roomsGrid(1, CInt(c)) = getString(_roomStrKey(c)) + vrfUnitPlaceString & "(m³)"
                    End If

                Case RoomCols.RH, RoomCols.AFARH
                    ' RH headers carry no unit, so the break is inserted right after "RH" inside
                    ' the label.
                    _roomsGrid(1, CInt(c)) = getString(_roomStrKey(c)).Replace("RH", "RH" + vrfUnitPlaceString)

            End Select
            _roomsGrid.AutoSizeCol(CInt(c))
        Next
        If _isR32VRF Then
            _roomsGrid.Cols(4).Width += 10
            _roomsGrid.Cols(5).Width += 10
            _roomsGrid.Cols(6).Width += 10
        End If
        ' Columns 12 and 14 are set to the wider of the two, and column 14 is kept at least 62
        ' pixels wide.
        Dim dencityColwidth As Integer = Math.Max(_roomsGrid.Cols(12).Width, _roomsGrid.Cols(14).Width)
        _roomsGrid.Cols(12).Width = dencityColwidth
        _roomsGrid.Cols(14).Width = Math.Max(dencityColwidth, 62)


        For Each c As Object In [Enum].GetValues(GetType(R32Cols))
            ' Every R32 column follows the VRF flag unless the Select below forces it hidden.
            Dim vis As Boolean = _isR32VRF

            ' The room height, below-2.2m, install height and ventilation columns stay hidden in
            ' both modes.
            Select Case c
                Case R32Cols.RoomHeight, R32Cols.LessThan2_2m
                    vis = False
                Case R32Cols.InstallHeight, R32Cols.Ventilation, R32Cols.Venti_Check
                    vis = False
            End Select

            _roomsGrid.Cols(c).Visible = vis
            ' The safety measurement column always shows its cell button. Of the other R32
            ' columns, all but the checkbox and install-height columns are made read-only.
            If c = R32Cols.SafetyMeasurement Then
                _roomsGrid.Cols(28).ShowButtons = C1.Win.C1FlexGrid.ShowButtonsEnum.Always
            ElseIf c <> R32Cols.InstallHeight AndAlso c <> R32Cols.LessThan2_2m AndAlso c <> R32Cols.RoomLoc_Check AndAlso c <> R32Cols.MoveRestricted AndAlso c <> R32Cols.Venti_Check Then
                _roomsGrid.Cols(c).AllowEditing = False
            End If

        Next

        ' Room import and export is turned off while in R32 VRF mode.
        _roomImpExpGroupBox.Enabled = Not _isR32VRF

    End Sub


    Private Sub ReCalcVolume(row As Integer)

        If _isR32VRF Then
        Else
        End If


    End Sub


    ''' <summary>
    ''' Does nothing if the row's ROT column holds no Room.
    ''' </summary>
    Private Sub ReCalcR32Columns(row As Integer)

        Dim g = _roomsGrid

        Dim rm As Room = TryCast(g.GetUserData(row, RoomCols.ROT), Room)
        If rm Is Nothing Then
            Exit Sub
        End If
        Dim info As New TypingR32Info

        info.SystemDivision = GetSystemDivision()
        info.ChkEN378Flam = _activeSystem.LegislCompEN378
        info.ChkEN378Tox = _activeSystem.LegislCompEN378_Tox

        ' If the general tab is shown, its EN378 checkboxes take precedence over the saved values
        ' on the active system, so edits not yet applied are used.
        If _propertyTab.TabPages.Contains(_generalTabPage) Then
            info.ChkEN378Flam = _legEN378Check.Checked
            info.ChkEN378Tox = _legEN378ToxCheck.Checked
        End If

        info.RoomName = CStr(g(row, RoomCols.Room))
        ' The area in column 12 is converted to the base unit and then rounded to a whole number
        ' by CInt.
        info.Area = CInt(GetBaseArea(CDbl(g(row, 12))))
        ' The height in column 13 is squared, passed through the area conversion and then
        ' square-rooted. This converts a length with the area converter: if the area factor is k²,
        ' then h=3 gives 9, then 9k², then 3k.
        info.Height = CDec(Math.Sqrt(GetBaseArea(CDbl(g(row, 13)) * CDbl(g(row, 13)))))
        info.Volume = CDec(GetBaseVolume(CDbl(g(row, 14))))
        info.LowestChk = (g.GetCellCheck(row, 18) = CheckEnum.Checked)
        info.MoveRestrictedChk = (g.GetCellCheck(row, 20) = CheckEnum.Checked)
        info.Ventilation = (g.GetCellCheck(row, 22) = CheckEnum.Checked)

        ' If column 28 holds no R32SafetyMeasurements value, such as a plain string, the
        ' measurement defaults to none.
        Dim currentTip As GlobalModule.R32SafetyMeasurements = GlobalModule.R32SafetyMeasurements.none
        Dim udat As Object = g.GetUserData(row, 28)
        If udat IsNot Nothing Then
            If TypeOf udat Is GlobalModule.R32SafetyMeasurements Then
                currentTip = CType(udat, GlobalModule.R32SafetyMeasurements)
            End If
        End If

        info.R32Safety = currentTip

        ' The room is flagged as over the density limit only when column 29 carries the style
        ' named "red".
        Dim toFloorCellStyle As CellStyle = g.GetCellStyle(row, 29)

        info.IsOverRoomDencity = (toFloorCellStyle IsNot Nothing AndAlso toFloorCellStyle.Name = "red")

        ' The Room recomputes its R32 results from info. The values written to the grid below come
        ' from the results this call produces.
        rm.RefreshR32Info(_activeSystem, True, info)


        ' The Japanese region fills only columns 23, 24 and 27. Elsewhere the result columns are
        ' written only in R32 VRF mode.
        If GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Japanese Then
            g(row, 23) = rm.R32InformationJP.NoSafeText
            g(row, 24) = rm.R32InformationJP.LowestLimitText

            g(row, 27) = rm.R32InformationJP.AreaStateText
        Else

            Dim currentmeas As GlobalModule.R32SafetyMeasurements = info.R32Safety
            If _isR32VRF Then
                Dim rng As CellRange = g.GetCellRange(row, 23, row, 25)
                Dim rg1 As CellRange = g.GetCellRange(row, 26)
                ' An error replaces the three area columns with one merged yellow and red cell,
                ' and column 26 gets the same colors.
                If rm.R32Information.EroorText <> "" Then
                    rng.Data = rm.R32Information.EroorText

                    rng.StyleNew.BackColor = System.Drawing.Color.Yellow
                    rng.StyleNew.ForeColor = System.Drawing.Color.Red
                    ' The Contains check keeps the range from being added to MergedRanges twice
                    ' when the row is recalculated.
                    If g.MergedRanges.Contains(rng) = False Then
                        g.MergedRanges.Add(rng)
                    End If
                    rg1.StyleNew.BackColor = System.Drawing.Color.Yellow
                    rg1.StyleNew.ForeColor = System.Drawing.Color.Red

                Else
                    rng.StyleNew.BackColor = System.Drawing.Color.White
                    rng.StyleNew.ForeColor = System.Drawing.Color.Black
                    ' The merge is removed before the separate A, B and C area texts are written
                    ' back.
                    If g.MergedRanges.Contains(rng) Then
                        g.MergedRanges.Remove(rng)
                    End If
                    g(row, 23) = rm.R32Information.AreaText_A
                    g(row, 24) = rm.R32Information.AreaText_B
                    g(row, 25) = rm.R32Information.AreaText_C

                    rg1.StyleNew.BackColor = System.Drawing.Color.White
                    rg1.StyleNew.ForeColor = System.Drawing.Color.Black
                End If
                g(row, 26) = rm.R32Information.GraphAreaText '設置可能面積Ｉ
                g(row, 27) = rm.R32Information.EquipmentText
                SetSafetyEquipmentColWidth()
                Dim prpRng As CellRange = _roomsGrid.GetCellRange(row, 28)

                ' When a safety measure can be chosen, column 28 becomes an integer drop-down with
                ' keys 0 and 1.
                Dim tips As New Dictionary(Of Integer, String)
                If rm.R32Information.SelectableSafety Then

                    tips.Add(0, ResourceUtility.GetInstance().GetString("D0005F0217"))
                    tips.Add(1, ResourceUtility.GetInstance().GetString("D0005F0209"))
                    prpRng.StyleNew.DataType = GetType(Integer)
                    prpRng.StyleNew.DataMap = tips
                    ' A previous choice of 0 or 1 is kept. Any other value falls back to key 0.
                    If tips.ContainsKey(currentmeas) = True Then
                        prpRng.Data = currentmeas
                    Else
                        prpRng.Data = tips.Keys.First
                    End If

                Else
                    ' When no choice is allowed, the data map is removed and the cell shows the
                    ' measurement text as a plain string.
                    prpRng.StyleNew.DataType = GetType(String)
                    prpRng.StyleNew.DataMap = Nothing
                    prpRng.Data = rm.R32Information.MeasurementText
                End If
            End If
        End If

    End Sub

End Class
