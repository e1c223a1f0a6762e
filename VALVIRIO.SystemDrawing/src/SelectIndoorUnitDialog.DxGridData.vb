' Builds and reads the dialog's indoor-unit selection grids. setGridDataDx fills one grid with a
' block of rows per unit division: a label column, merged type-name, picture and PMV-checkbox
' columns, and one column per capacity rank holding cooling, sensible and heating capacity plus an
' editable unit count. All count cells share one NumericUpDownNoBeep editor whose ValueChanged and
' MouseWheel events go to the class's handlers. RefreshTotalCapacity later walks the enabled
' grids, multiplies each unit's capacities by the count entered in its block, writes the sums to
' _totalC1FlexGrid and rebuilds _iuDic. getIndoorUnitImage scales a division picture to fit the
' merged image column.
Imports C1.Win.C1FlexGrid

Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.C1FlexGridTools
Imports VALVIRIO.SystemDrawing.Model.Extension

Partial Public Class SelectIndoorUnitDialog
    Inherits DialogBase






    ''' <summary>
    ''' Rebuilt from scratch on every RefreshTotalCapacity call and holds only units whose entered
    ''' count is above zero.
    ''' </summary>
    Private _iuDic As Dictionary(Of FixedIndoorUnit, Integer)  '室内ユニット内訳　室内機,台数

    ''' <summary>
    ''' Each division takes _unitRows consecutive rows starting after the fixed rows, and capacity
    ''' rank n (in sorted key order) always maps to column 5 + n in every block. The cool-capacity
    ''' cell of each present unit carries the FixedIndoorUnit as UserData, which
    ''' RefreshTotalCapacity relies on to find units.
    ''' </summary>
    Private Sub setGridDataDx(targetGrid As C1FlexGrid, targetIndoorunits As SortedList(Of Long, FixedIndoorUnit), targetIndoorunitDivisions As SortedList(Of Integer, FixedIndoorUnitDivision), capacityRanks As SortedList(Of Decimal, Decimal))
        Dim evenner, oddner, pmvString, pmvReadOnlyString As Color
        pmvString = Color.FromArgb(204, 255, 255)
        evenner = Color.FromArgb(141, 180, 226)
        oddner = Color.FromArgb(230, 184, 183)

        ' Shrinking to the fixed rows first discards any data rows from an earlier fill before the
        ' grid is resized for the new divisions.
        targetGrid.Rows.Count = targetGrid.Rows.Fixed
        targetGrid.Rows.Count = targetGrid.Rows.Fixed + targetIndoorunitDivisions.Count * _unitRows
        Dim gridRowStart As Integer = targetGrid.Rows.Fixed
        Dim capacityStart As Integer = 0

        targetGrid.Cols.Count = targetGrid.Cols.Fixed + _unitRows + capacityRanks.Count

        For Each capacityRank In capacityRanks
            ' Row 1 holds the rank headers, formatted with "0.0#": 2.8 shows as "2.8", 2.25 as
            ' "2.25", 3 as "3.0".
            targetGrid(1, 5 + capacityStart) = capacityRank.Value.ToString("0.0#")
            capacityStart += 1
        Next

        Dim cool As CellStyle = targetGrid.Styles.Add("Cool")
        cool.BackColor = evenner
        Dim Heat As CellStyle = targetGrid.Styles.Add("Heat")
        Heat.BackColor = oddner

        Dim ReadOnly1 As CellStyle = targetGrid.Styles.Add("ReadOnly1")
        ReadOnly1.BackColor = pmvString
        Dim ReadOnly2 As CellStyle = targetGrid.Styles.Add("ReadOnly2")
        ReadOnly2.BackColor = SystemColors.Window

        Dim editableNumeric As CellStyle = targetGrid.Styles.Add(_editableNumericStyle)
        editableNumeric.BackColor = SystemColors.Window
        Dim editableNumericValueChanged As CellStyle = targetGrid.Styles.Add(_editableNumericValueChangeStyle)
        editableNumericValueChanged.BackColor = Color.LemonChiffon

        Dim numerValue = New Global.VALVIRIO.SystemDrawing.Model.TextTools.NumericUpDownNoBeep
        numerValue.Minimum = 0
        numerValue.Maximum = 64
        numerValue.Font = New Font("Arial", 9)
        numerValue.BorderStyle = BorderStyle.None
        ' Both editable styles below share this single editor instance, so these handlers fire for
        ' every count cell in the grid.
        AddHandler numerValue.ValueChanged, AddressOf _numericUpDown_ValueChanged
        AddHandler numerValue.MouseWheel, AddressOf Numeric_Mousewheel

        editableNumeric.Editor = numerValue
        editableNumericValueChanged.Editor = numerValue

        Dim noCheckOdd As CellStyle = targetGrid.Styles.Add("Nocheck")
        noCheckOdd.BackColor = pmvString
        noCheckOdd.DataType = GetType(String)
        Dim noCheckEven As CellStyle = targetGrid.Styles.Add("Nocheck2")
        noCheckEven.BackColor = SystemColors.Window
        noCheckEven.DataType = GetType(String)

        Dim ChkOdd As CellStyle = targetGrid.Styles.Add("CheckBox1")
        ChkOdd.BackColor = pmvString
        ChkOdd.DataType = GetType(Boolean)
        ChkOdd.ImageAlign = ImageAlignEnum.CenterCenter
        Dim ChkEven As CellStyle = targetGrid.Styles.Add("CheckBox2")
        ChkEven.BackColor = SystemColors.Window
        ChkEven.DataType = GetType(Boolean)
        ChkEven.ImageAlign = ImageAlignEnum.CenterCenter

        Dim divisionCount As Integer = 0
        For Each indoorUnitDivision In targetIndoorunitDivisions.Values
            Dim RightBack As CellStyle = Nothing
            Dim PmvBack As CellStyle = Nothing
            Dim PmvEnable As CellStyle = Nothing

            ' Alternates the background per division: the first, third, … blocks use the
            ' ReadOnly1/Nocheck/CheckBox1 set, the others the window-coloured set.
            If divisionCount Mod 2 = 0 Then
                RightBack = ReadOnly1
                PmvBack = noCheckOdd
                PmvEnable = ChkOdd
            Else
                RightBack = ReadOnly2
                PmvBack = noCheckEven
                PmvEnable = ChkEven
            End If

            Dim gridRange = New C1.Win.C1FlexGrid.CellRange
            For id = 0 To 3
                ' Writes the four row labels into column 1 of the current block.
                gridRange = targetGrid.GetCellRange(gridRowStart + id, 1)
                Dim strInfo As String = ""
                Select Case id
                    Case 0
                        strInfo = getString("D0029F0024")
                    Case 1
                        strInfo = getString("D0029F0025")
                    Case 2
                        strInfo = getString("D0029F0026")
                    Case 3
                        strInfo = getString("D0029F0027")
                End Select

                gridRange.Data = strInfo
                gridRange.Style = RightBack
            Next

            gridRange = targetGrid.GetCellRange(gridRowStart, 2, gridRowStart + _unitRows - 1, 2)
            targetGrid.MergedRanges.Add(gridRange)
            gridRange.Data = indoorUnitDivision.TypeName
            gridRange.Style = RightBack

            gridRange = targetGrid.GetCellRange(gridRowStart, 3, gridRowStart + _unitRows - 1, 3)
            targetGrid.MergedRanges.Add(gridRange)
            Dim imgName As String = indoorUnitDivision.ImageName
            gridRange.Image = getIndoorUnitImage(imgName, 83, 70)
            gridRange.StyleNew.ImageAlign = ImageAlignEnum.CenterTop
            gridRange.StyleNew.BackColor = SystemColors.Window


            ' The image name is kept on the block's first row.
            Dim rcimg = targetGrid.Rows(gridRowStart)
            rcimg.UserData = imgName

            gridRange = targetGrid.GetCellRange(gridRowStart, 4, gridRowStart + _unitRows - 1, 4)
            targetGrid.MergedRanges.Add(gridRange)
            gridRange.Style = PmvEnable
            Dim capacityCodes = New List(Of Decimal)
            Dim PmvChkFlag As Boolean = False
            Dim PmvConnectFlag As Boolean = False
            Dim stringF As String = "0.0"
            For Each indoorUnit In targetIndoorunits.Values
                If indoorUnit.Division Is indoorUnitDivision Then
                    Dim capcount As Integer = 0
                    For Each capacityRank In capacityRanks
                        ' Finds the unit's column by matching CapacityCode to a rank key; Exit For
                        ' stops before capcount is incremented, so capcount ends as the rank's
                        ' index. With keys {2.2, 2.8, 3.6} and code 2.8, capcount is 1 and the
                        ' unit goes to column 6; with no match capcount equals the rank count and
                        ' the unit is skipped.
                        If capacityRank.Key = indoorUnit.CapacityCode Then
                            ' capacityCodes records which rank columns are used in this division
                            ' so that unused columns can be restyled after the loop.
                            If capacityCodes.Contains(indoorUnit.CapacityCode) Then
                                Exit For
                            Else
                                capacityCodes.Add(indoorUnit.CapacityCode)
                                Exit For
                            End If
                        End If
                        capcount += 1
                    Next
                    If capcount <= capacityRanks.Count - 1 Then
                        gridRange = targetGrid.GetCellRange(gridRowStart, 5 + capcount)

                        Dim cz = _unitSet.BaseUnitToUnit(PhysicalUnitType.Power, indoorUnit.CoolCapacity)
                        gridRange.Data = cz.ToString(stringF)
                        gridRange.Style = cool
                        gridRange.UserData = indoorUnit
                        gridRange = targetGrid.GetCellRange(gridRowStart + 1, 5 + capcount)
                        cz = _unitSet.BaseUnitToUnit(PhysicalUnitType.Power, indoorUnit.SenesibleCapacity)
                        gridRange.Data = cz.ToString(stringF)
                        gridRange.Style = cool
                        gridRange = targetGrid.GetCellRange(gridRowStart + 2, 5 + capcount)
                        cz = _unitSet.BaseUnitToUnit(PhysicalUnitType.Power, indoorUnit.HeatCapacity(_document.ActiveSystem.UseHeatMax))
                        gridRange.Data = cz.ToString(stringF)
                        gridRange.Style = Heat
                        gridRange = targetGrid.GetCellRange(gridRowStart + 3, 5 + capcount)

                        ' The initial count is the number of units in the active system whose
                        ' master is this unit; any such unit with PMVConnect also marks the
                        ' division's checkbox as on.
                        Dim countmaster As Integer = 0
                        For Each findindoor In _document.ActiveSystem.IndoorUnits
                            If findindoor.Master(False) IsNot Nothing AndAlso findindoor.Master(False) Is indoorUnit Then
                                countmaster += 1
                                If findindoor.PMVConnect Then
                                    PmvConnectFlag = True
                                End If
                            End If
                        Next
                        'initialize
                        If countmaster > 0 Then
                            ' A non-zero starting count gets the highlighted style so pre-existing
                            ' selections stand out from untouched cells.
                            gridRange.Style = targetGrid.Styles(_editableNumericValueChangeStyle)
                        Else
                            gridRange.Style = editableNumeric
                        End If
                        gridRange.Data = countmaster
                    End If
                    ' The checkbox column is only made a Boolean checkbox if at least one unit of
                    ' the division can connect PMV in the current system division.
                    If indoorUnit.ConnectablePMV(_document.ActiveSystem.SystemDivision) = True Then
                        PmvChkFlag = True
                    End If
                End If
            Next
            gridRange = targetGrid.GetCellRange(gridRowStart, 4, gridRowStart + _unitRows - 1, 4)
            If PmvChkFlag Then
                gridRange.Data = PmvConnectFlag
            Else
                ' Without a PMV-capable unit the merged cell falls back to a String-typed style,
                ' so no checkbox is drawn.
                gridRange.Style = PmvBack
            End If

            Dim capgridcount As Integer = 0
            For Each capcode In capacityRanks
                ' Rank columns with no unit in this division get the label-column background
                ' across the whole block.
                If capacityCodes.Contains(capcode.Key) = False Then
                    gridRange = targetGrid.GetCellRange(gridRowStart, 5 + capgridcount, gridRowStart + _unitRows - 1, 5 + capgridcount)
                    gridRange.Style = RightBack
                End If
                capgridcount += 1
            Next

            gridRowStart += _unitRows
            divisionCount += 1
        Next
    End Sub

    ''' <summary>
    ''' Fits the picture inside width×height while keeping its aspect ratio, then centres it
    ''' vertically on a canvas 76 pixels high. A 200×100 picture with 83×70 becomes 83×42 (83 × 0.5
    ''' = 41.5, rounded to even by Convert.ToInt32) and is drawn at y = (76 − 42) / 2 = 17; a square
    ''' picture becomes height×height.
    ''' </summary>
    Private Function getIndoorUnitImage(imageName As String, width As Integer, height As Integer, Optional scrollHegiht As Integer = -1) As Image
        Dim img As Image = _root.ImageManager.GetImage(imageName.ToLower())
        Dim oWidth As Integer = height
        Dim oHeight As Integer = height
        Dim iWidth As Integer = width
        Dim iHeight As Integer = height
        ' 考繊比率 
        If img.Width > img.Height Then
            oWidth = iWidth
            oHeight = Convert.ToInt32(iWidth * (CType(img.Height, Double) / CType(img.Width, Double)))
        ElseIf img.Width < img.Height Then
            oHeight = iHeight
            oWidth = Convert.ToInt32(iHeight * (CType(img.Width, Double) / CType(img.Height, Double)))
        End If
        ' オブジェクト生成  
        Dim outputImg As New Bitmap(oWidth, 76)

        ' 描画先指定  
        Using g = Graphics.FromImage(outputImg)
            Dim ia As Integer = CInt((76 - oHeight) / 2)
            If scrollHegiht > 0 Then
                ' A positive scrollHegiht moves the picture up by 76 − scrollHegiht pixels, so
                ' part of it can fall outside the canvas.
                g.DrawImage(img, 0, ia + scrollHegiht - 76, oWidth, oHeight)
            Else
                g.DrawImage(img, 0, ia, oWidth, oHeight)
            End If
        End Using
        Return outputImg
    End Function

    ''' <summary>
    ''' Sums are kept in base units and converted only for display, so conversion rounding does not
    ''' accumulate across units.
    ''' </summary>
    Private Sub RefreshTotalCapacity()
        Dim totalCode As Decimal = 0
        Dim totalY As Decimal = 0
        Dim totalCapaC As Decimal = 0
        Dim totalCapaE As Decimal = 0
        Dim totalCapaB As Decimal = 0

        _iuDic = New Dictionary(Of FixedIndoorUnit, Integer)
        For Each c1FlexGrid In grids
            If c1FlexGrid.Enabled Then
                ' Stepping by _unitRows visits the first row of each division block, where the
                ' cool-capacity cell holds the unit in UserData.
                For targetRow As Integer = c1FlexGrid.Rows.Fixed To c1FlexGrid.Rows.Count - 1 Step _unitRows
                    For targetCol As Integer = 5 To c1FlexGrid.Cols.Count - 1
                        If c1FlexGrid.GetCellRange(targetRow, targetCol).UserData IsNot Nothing Then
                            If TypeOf c1FlexGrid.GetCellRange(targetRow, targetCol).UserData Is FixedIndoorUnit Then
                                Dim indoorUnit As FixedIndoorUnit = CType(c1FlexGrid.GetCellRange(targetRow, targetCol).UserData, FixedIndoorUnit)
                                Dim dataV As String = ""
                                ' The count is read from the last row of the block in the same
                                ' column; an empty or non-integer cell leaves cnt at 0, so the
                                ' unit adds nothing and is not recorded.
                                If c1FlexGrid.GetData(targetRow + _unitRows - 1, targetCol) IsNot Nothing Then
                                    dataV = c1FlexGrid.GetData(targetRow + _unitRows - 1, targetCol).ToString
                                End If
                                Dim cnt As Integer = 0
                                If Integer.TryParse(dataV, cnt) Then
                                    ' Example: a unit with cooling capacity 2.8 and a count of 3
                                    ' adds 8.4 to totalCapaC.
                                    totalCapaC += indoorUnit.CoolCapacity * cnt
                                    totalCapaE += indoorUnit.SenesibleCapacity * cnt
                                    totalCapaB += indoorUnit.HeatCapacity(_document.ActiveSystem.UseHeatMax) * cnt
                                    totalCode += indoorUnit.CapacityCode * cnt
                                    totalY += indoorUnit.CapacityCode * cnt
                                End If
                                If cnt > 0 Then
                                    _iuDic.Add(indoorUnit, cnt)
                                End If
                            End If
                        End If
                    Next
                Next
            End If
        Next
        ' Layout is suspended so the four cell updates are applied together.
        _totalC1FlexGrid.SuspendLayout()
        _totalC1FlexGrid(0, 1) = totalCode.ToString(_strForm)
        ' Besides the formatted text, the raw capacity-code sum is stored as the cell's UserData.
        _totalC1FlexGrid.SetUserData(0, 1, totalY)
        _totalC1FlexGrid(1, 1) = _unitSet.BaseUnitToUnit(PhysicalUnitType.Power, totalCapaC).ToString(_strForm)
        _totalC1FlexGrid(2, 1) = _unitSet.BaseUnitToUnit(PhysicalUnitType.Power, totalCapaE).ToString(_strForm)
        _totalC1FlexGrid(3, 1) = _unitSet.BaseUnitToUnit(PhysicalUnitType.Power, totalCapaB).ToString(_strForm)
        _totalC1FlexGrid.ResumeLayout()
    End Sub

End Class
