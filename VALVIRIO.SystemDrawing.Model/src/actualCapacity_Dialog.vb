' Shows, and can export to an Excel workbook, a step-by-step breakdown of the actual-capacity
' calculation for one cooling and heating system: unit lists, piping, correction formulas, factors
' and corrected capacities. The constructor fills the system combo box and selects an entry, which
' raises SelectedIndexChanged. That handler stores the chosen TubingSystem in _ts and its
' Calculation in _calc, then calls dataLoad to fill the on-screen grid. The export button does the
' same with a second grid and forExcel set, then saves that grid. dataLoad sizes the grid first,
' then moves a running row cursor down through fixed sections, and SetJoinCell places long formula
' text in a merged range on screen or in a single cell for export.
Imports C1.Win.C1FlexGrid

Public Class actualCapacity_Dialog
    Inherits DialogBaseBase

    ''' <summary>
    ''' The system currently shown. The constructor sets it, and the combo-box handler and the
    ''' export button replace it before each dataLoad. dataLoad reads it for the fresh-air check,
    ''' the building diversity and the summary labels, so it must belong to the calc passed in.
    ''' </summary>
    Private _ts As TubingSystem = Nothing
    ''' <summary>
    ''' Calculation result of _ts. Both callers of dataLoad assign it from _ts.Calculation just
    ''' before the call, and the outdoor pipe-factor section of dataLoad reads this field rather
    ''' than its calc argument.
    ''' </summary>
    Private _calc As CalculationActualCapacity = Nothing
    ''' <summary>
    ''' The constructor replaces this initial value with the localized string returned by getString.
    ''' </summary>
    Private _noDataStr As String = "－"

    ''' <summary>
    ''' Builds the dialog for one document. When ts is given, only that system is offered and the
    ''' eligibility filter is not applied. When ts is Nothing, every system of the document that
    ''' passes the filter is offered, and the document's active system is preferred. Selecting an
    ''' item at the end triggers the first dataLoad. If the filter leaves the list empty, nothing is
    ''' selected and the grid stays empty.
    ''' </summary>
    Public Sub New(ByVal root As IDialogArgs, ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.InitializeForm()
        Me.initializeWindow(Me)

        ' The dialog title comes from the localized string table.
        Me.Text = getString("D0024F0000")

        _noDataStr = getString("D0024F0013")

        ' Width 0 and height 0 hide column 0 and row 0 of the grid. dataLoad never writes there,
        ' since its content starts at row 1 and column 2.
        Me._resultGrid2.Cols(0).Width = 0
        Me._resultGrid2.Rows(0).Height = 0

        ' CurrentDocument must be set before an item is selected below. That selection loads the grid, and
        ' dataLoad reads CurrentDocument.UnitSetting.
        Me.CurrentDocument = document

        If ts Is Nothing Then
            ' The active system is only a preference. It is selected below if it passed the
            ' filter; otherwise the first listed system is selected.
            _ts = Me.CurrentDocument.ActiveSystem

            For i As Integer = 0 To Me.CurrentDocument.TubingSystems.Count - 1
                Dim sel As TubingSystem = Me.CurrentDocument.TubingSystems.ItemAt(i)

                ' A system is listed only when it has at least one outdoor unit and one indoor
                ' unit, its actual-capacity calculation isn't cancelled, and it has a
                ' SystemDivision. dataLoad reads SystemDivision.IsFreshAir and can read
                ' OutdoorUnits.First without further checks, and these conditions keep those reads
                ' valid for listed systems.
                If sel.OutdoorUnits.Count > 0 AndAlso sel.IndoorUnits.GetIndoorUnits.Count > 0 AndAlso _
                    Not sel.IsCancelActualCapacity AndAlso Not sel.SystemDivision Is Nothing Then
                    Me.systemComboBox.Items.Add(sel)
                End If
            Next
        Else
            ' A system passed in explicitly is listed as it is, even if it would fail the filter
            ' above.
            _ts = ts
            Me.systemComboBox.Items.Add(ts)
        End If

        ' This call comes before the selection below, so it prepares the grid before the first
        ' dataLoad fills it.
        HighDpiInitialize.InitFlexGrid(_resultGrid2)

        ' Setting SelectedItem or SelectedIndex raises SelectedIndexChanged, which loads the grid.
        ' That is why CurrentDocument and the item list must be ready before this point.
        If Me.systemComboBox.Items.Contains(_ts) Then
            Me.systemComboBox.SelectedItem = _ts
        Else
            If systemComboBox.Items.Count > 0 Then
                Me.systemComboBox.SelectedIndex = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Spreadsheet-style column letters for the report grid. A is 1 and each following letter adds
    ''' one, so B=2, D=4, E=5, F=6, G=7, J=10, K=11 and N=14. SetJoinCell takes these as the left
    ''' and right columns of a range; E to N, for example, spans columns 5 through 14.
    ''' </summary>
    Private Enum Cols2
        A = 1
        B
        C
        D
        E
        F
        G
        H
        I
        J
        K
        L
        M
        N
        O
        P
        Q
        R
    End Enum

    ''' <summary>
    ''' Rebuilds the whole report for calc in the given grid. A single cursor moves down the grid
    ''' section by section. Despite its name, col holds that current row index, because the grid
    ''' indexer takes the row first and the column second. Each section writes a title row, a
    ''' column-header row and one or more rows per unit, then moves col past what it wrote plus
    ''' blank spacer rows. forExcel turns off merged cells and column auto-sizing.
    ''' </summary>
    Private Sub dataLoad(ByVal calc As CalculationActualCapacity, ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal forExcel As Boolean)
        ' Nothing is drawn while no system is selected. calc has no separate check here, because
        ' callers pass _ts.Calculation.
        If Not _ts Is Nothing Then

            ' Custom merging makes the grid apply the ranges that SetJoinCell adds to
            ' MergedRanges.
            grid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom

            ' Clearing contents and merged ranges first keeps cells and merges from a previously
            ' shown system out of the new report.
            grid.Clear()
            grid.MergedRanges.Clear()

            Dim isCoolOnlyMode As Boolean = False

            ' Cool-only unit types turn off every heating block below, both in the row budget and
            ' in the output.
            If calc.TubingSystem.UnitType = UnitTypeKeys.CoolOnly Or calc.TubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
                isCoolOnlyMode = True
            End If

            'Rowに空欄を仮設定(行数を伝える)
            If calc.TubingSystem.SetOutdoorUnit Is Nothing Then
                ' The row budget is set before any writing, so the indexed writes below fall
                ' inside the grid. The base is 10 rows when an outdoor set unit exists and 6
                ' otherwise, matching the taller outdoor section written for a set unit.
                grid.Rows.Count = 6
            Else
                grid.Rows.Count = 10
            End If

            ' Each addition in this block corresponds to one section written below.
            ' Result_Cool.Count counts every key, including a "total" entry if there is one,
            ' although the loops skip that key. For example, with 4 keys in Result_Cool the first
            ' addition reserves 7 rows.
            With grid.Rows
                'CoolのIndooUnit数　＋　header(1行)　+　合計(1行)　+　Spacer(1行)
                .Count += (calc.Result_Cool.Count + 3)
                If 0 < calc.TubingSystem.Tubes.Count Then
                    '固定項目(1行)　+　各項目の行数　+　Spacer(1行)
                    .Count += (calc.TubingSystem.Tubes.Count + 3)
                End If

                If 0 < calc.TubingSystem.OuConnectTubes.Count Then
                    '固定項目(1行)　+　各項目の行数　+　Spacer(1行)
                    .Count += (calc.TubingSystem.OuConnectTubes.Count + 3)
                End If

                If 0 < calc.TubingSystem.Branches.Count Then
                    '固定項目(1行)　+　各項目の行数　+　Spacer(1行)
                    .Count += (calc.TubingSystem.Branches.Count + 3)
                End If

                If 0 < calc.TubingSystem.OuConnectBranches.Count Then
                    '固定項目(1行)　+　各項目の行数　+　Spacer(1行)
                    .Count += (calc.TubingSystem.OuConnectBranches.Count + 3)
                End If

                If 0 < calc.TubingSystem.HeaderJoints.Count Then
                    '固定項目(1行)　+　各項目の行数　+　Spacer(1行)
                    .Count += (calc.TubingSystem.HeaderJoints.Count + 3)
                End If

                If 0 < calc.TubingSystem.FlowSelectors.Count Then
                    '固定項目(1行)　+　各項目の行数　+　Spacer(1行)
                    .Count += (calc.TubingSystem.FlowSelectors.Count + 3)
                End If

                'List of Equivalent Length
                '固定項目(1行)　 ＋　IndoorUnit(Heat/Cool)数*2　+ Spacer(1行)
                .Count += (calc.Result_Cool.Count * 2 + 1)

                '配管相当長調整
                'Total 長(1行)　+　Spacer(1行)
                .Count += (1 + 1)

                '室外機設置場所による配管長補正Z
                'Total 長(1行)　+　Spacer(1行)
                .Count += (1 + 1)

                '室外機設置場所による配管長補正
                'Total 長(1行)　+　Spacer(1行)
                .Count += (1 + 1)

                '室内機Coolの計算
                .Count += calc.Result_Cool.Count * 5
                ' Together with the per-unit multiples, these constants reserve the title, header
                ' and spacer rows of the later sections. The parts that exist only for heating are
                ' added only when isCoolOnlyMode is False.
                .Count += 2

                '室内機Heatの計算
                If Not isCoolOnlyMode Then
                    .Count += 3
                    ' Five rows per unit matches the block height of the heating capacity section,
                    ' where each block starts at col + (row - 1) * 5.
                    .Count += calc.Result_Cool.Count * 5
                End If

                .Count += 2
                .Count += 4
                ' Seven rows per unit matches the cooling pipe-length blocks. The six rows per
                ' unit further down match the heating pipe-length blocks.
                .Count += calc.Result_Cool.Count * 7
                .Count += 2

                If Not isCoolOnlyMode Then
                    .Count += 2
                    .Count += calc.Result_Cool.Count * 6
                    .Count += 2
                End If

                .Count += 2
                .Count += calc.Result_Cool.Count
                .Count += 2
                .Count += 9
                .Count += 2
                .Count += 12

                If Not isCoolOnlyMode Then
                    .Count += 8
                End If

                .Count += 2

                If Not isCoolOnlyMode Then
                    .Count += 5
                End If

                .Count += 3
                .Count += 10

                If Not isCoolOnlyMode Then
                    .Count += 6
                End If

                .Count += 8
                .Count += (calc.Result_Cool.Count + 3)
                .Count += (calc.Result_Cool.Count + 4)

                If Not isCoolOnlyMode Then
                    .Count += (calc.Result_Cool.Count + 3)
                End If

                .Count += calc.Result_Cool.Count

            End With

            ' rowIndex is the absolute grid row of the current unit or item. row is a counter
            ' within each section, starting at 1 for units and at 0 for piping items. str receives
            ' rendered formula text from the formula helpers.
            Dim rowIndex As Integer = 0
            Dim col As Integer = 1
            Dim row As Integer = 0
            Dim str As String = ""

            ' Outdoor master record whose formula names (FormulaA, FormulaD, FormulaDZ and the
            ' others) and capacities feed the later formula rows. It is set below, from the set
            ' unit or from the first outdoor unit's master.
            Dim OU As FixedOutdoorUnit = Nothing

            Dim sumIU_Cool As Decimal = 0
            Dim sumIU_Heat As Decimal = 0

            ' col is 1 here, so the label and the system name both land on row 1.
            grid(1, 2) = "System Name"
            grid(col, 3) = calc.TubingSystem.SystemName

            ' col becomes 3, the outdoor title row. Row 4 then gets the column headers, and the
            ' unit rows start at row 5.
            col += 2
            row = col + 0

            grid(row, 2) = "Outdoor Unit"
            row += 1

            grid(row, 3) = "Unit Name"
            grid(row, 4) = "Model Name"
            grid(row, 5) = ""
            grid(row, 6) = "Center"
            grid(row, 7) = "No"
            grid(row, 8) = "Real Len."
            grid(row, 9) = "Equiv Len."
            grid(row, 10) = ""
            grid(row, 11) = "Elevation"

            row += 1

            ' With a set unit, row 5 shows the set and rows 6 to 9 are labelled for four member
            ' units. Each unit in OutdoorUnits is written on the next row below the set row,
            ' numbered from 1, with ○ marking the primary one. col then goes from 3 to 11, leaving
            ' row 10 blank before the indoor title.
            If calc.TubingSystem.SetOutdoorUnit IsNot Nothing Then

                grid(row, 2) = "Outdoor SetUnit"
                grid(row + 1, 2) = "Outdoor Unit-1"
                grid(row + 1, 3) = "-"
                grid(row + 2, 2) = "Outdoor Unit-2"
                grid(row + 2, 3) = "-"
                grid(row + 3, 2) = "Outdoor Unit-3"
                grid(row + 3, 3) = "-"
                grid(row + 4, 2) = "Outdoor Unit-4"
                grid(row + 4, 3) = "-"

                OU = calc.TubingSystem.SetOutdoorUnit

                Dim modelName As String = String.Empty
                ' The model name text depends on the AntiCorrosion setting of
                ' OutdoorUnits.Typical.
                modelName = OU.ModelName(calc.TubingSystem.OutdoorUnits.Typical.AntiCorrosion)

                grid(row, 3) = "OU-1"
                grid(row, 4) = modelName

                ' The status text reports auto-sizing and the cooling over-capacity flag of the
                ' outdoor result. When neither applies, the cell stays empty. In this branch the
                ' text goes to column 6; in the single-unit branch it goes to column 5.
                If calc.TubingSystem.OutdoorunitAutoSize Then
                    If calc.ResultOU_Cool.IsOverCapacity Then
                        grid(row, 6) = "Auto & OverCapacity"
                    Else
                        grid(row, 6) = "Auto Sized"
                    End If
                Else
                    If calc.ResultOU_Cool.IsOverCapacity Then
                        grid(row, 6) = "OverCapacity"
                    End If
                End If

                grid(row, 7) = "-"
                grid(row, 8) = "-"
                grid(row, 9) = "-"

                Dim index As Integer = 1

                For Each ouItem As OutdoorUnit In calc.TubingSystem.OutdoorUnits
                    grid(row + index, 4) = ouItem.GetModelName
                    grid(row + index, 6) = If(ouItem.IsPrimary, "○", "-")
                    grid(row + index, 7) = index.ToString


                    ' The real and equivalent connecting lengths of each member come from the same
                    ' call, with False and True respectively. UnitSetting formats them as lengths.
                    grid(row + index, 8) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecText(PhysicalUnitType.Length, _
                                                                    calc.TubingSystem.GetOutdoorUnitConnectLength(ouItem, False))

                    grid(row + index, 9) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecText(PhysicalUnitType.Length, _
                                                                    calc.TubingSystem.GetOutdoorUnitConnectLength(ouItem, True))

                    grid(row + index, 11) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecText(PhysicalUnitType.Length, ouItem.Elevation)

                    index += 1
                Next

                col += 8
            Else

                ' Without a set unit, the single outdoor row is row 5 and col moves from 3 to 7,
                ' leaving row 6 blank before the indoor title. OutdoorUnits.First is read without
                ' a count check, so the system needs at least one outdoor unit here.
                OU = calc.TubingSystem.OutdoorUnits.First.Master

                grid(row, 3) = "OU-1"
                grid(row, 4) = calc.TubingSystem.OutdoorUnits.First.GetModelName

                If calc.TubingSystem.OutdoorunitAutoSize Then
                    If calc.ResultOU_Cool.IsOverCapacity Then
                        grid(row, 5) = "Auto & OverCapacity"
                    Else
                        grid(row, 5) = "Auto Sized"
                    End If
                Else
                    If calc.ResultOU_Cool.IsOverCapacity Then
                        grid(row, 5) = "OverCapacity"
                    End If
                End If

                grid(row, 6) = "-"
                grid(row, 7) = "-"
                ' Farthest length from the outdoor side: False for the real length and True for
                ' the equivalent length, matching the headers of columns 8 and 9.
                grid(row, 8) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecText(PhysicalUnitType.Length, _
                                                                calc.TubingSystem.Connection.GetOutdoorUnitFarthestLength(False))

                grid(row, 9) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecText(PhysicalUnitType.Length, _
                                                                calc.TubingSystem.Connection.GetOutdoorUnitFarthestLength(True))

                grid(row, 11) = ""
                col += 4
            End If

            ' The indoor title goes on the row col points to. Column headers go on the next row,
            ' and units start directly under them.
            grid(col, 2) = "IndoorUnit "
            col += 1

            grid(col, 3) = "UnitName"
            grid(col, 4) = "Model Name"
            grid(col, 7) = "Equiv Len."
            grid(col, 8) = "Correct H Len."
            grid(col, 11) = "Outdoor-Indoor H"

            row = 1


            ' Result_Cool keys identify the units. A "total" key holds no unit and is skipped here
            ' and in every other per-unit loop.
            For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Cool
                If de.Key = "total" Then
                    Continue For
                End If

                ' Heating result for the same key, so Result_Heat must contain every key that
                ' Result_Cool has.
                Dim sel As CalculationActualCapacity.calcIUResult = calc.Result_Heat.Item(de.Key)

                rowIndex = col + row

                grid(rowIndex, 2) = "IndoorUnit-" & row.ToString
                grid(rowIndex, 3) = de.Value.iu.UnitName
                grid(rowIndex, 4) = de.Value.室内機形名

                ' "Auto" is shown only when the system auto-sizes indoor units and this unit isn't
                ' excluded. Over-capacity in either cooling or heating marks the unit.
                If calc.TubingSystem.IndoorunitAutoSize AndAlso Not de.Value.iu.ExclideAutoSize Then
                    If de.Value.IsOverCapacity OrElse sel.IsOverCapacity Then
                        grid(rowIndex, 5) = "Auto & OverCapacity"
                    Else
                        grid(rowIndex, 5) = "Auto Sized"
                    End If
                Else
                    If de.Value.IsOverCapacity OrElse sel.IsOverCapacity Then
                        grid(rowIndex, 5) = "OverCapacity"
                    End If
                End If

                ' Length cells stay empty when the value isn't numeric; otherwise they include the
                ' unit text.
                grid(rowIndex, 7) = If(IsNumeric(de.Value.H_室外_室内_配管相当長), _
                            CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, de.Value.H_室外_室内_配管相当長), "")
                grid(rowIndex, 8) = If(IsNumeric(de.Value.J_室外_室内_落差考慮配管長), _
                            CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, de.Value.J_室外_室内_落差考慮配管長), "")

                grid(rowIndex, 11) = If(IsNumeric(de.Value.I_室外上_室内下_落差), _
                            CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, de.Value.I_室外上_室内下_落差), "")

                ' Running sums of master capacities, shown as "Capacity Sum" under the cooling and
                ' heating capacity sections. Heating uses the system's UseHeatMax choice.
                sumIU_Cool += de.Value.iu.Master(False).coolCapacity
                sumIU_Heat += de.Value.iu.Master(False).HeatCapacity(calc.TubingSystem.UseHeatMax)

                row += 1
            Next

            ' Moves past the header row, the unit rows and the spacing. With 3 unit keys and no
            ' "total" key, units fill the three rows under the header and one blank row follows.
            col += (calc.Result_Cool.Count + 2)

            ' Each list section has a title row, a header row and one row per item. col then moves
            ' past the last item plus one blank row; headers and flow selectors leave two blank
            ' rows.
            If 0 < calc.TubingSystem.Tubes.Count Then
                grid(col, 2) = "Tubes"
                col += 1

                grid(col, 2) = "No"
                grid(col, 3) = "Real Length"
                grid(col, 4) = "Eqiv Length"

                col += 1
                row = 0

                For Each sel As Tube In calc.TubingSystem.Tubes
                    rowIndex = col + row
                    ' Row labels combine a prefix with the item's Key.
                    grid(rowIndex, 2) = "Tube-" & sel.Key.ToString
                    grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, sel.Length)
                    grid(rowIndex, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, sel.EquivalentLength)
                    row += 1
                Next

                col += (row + 1)
            End If

            If 0 < calc.TubingSystem.OuConnectTubes.Count Then
                grid(col, 2) = "OU-Connect Tubes"
                col += 1

                grid(col, 2) = "No"
                grid(col, 3) = "Real Length"
                grid(col, 4) = "Eqiv Length"

                col += 1
                row = 0

                For Each sel As Tube In calc.TubingSystem.OuConnectTubes
                    rowIndex = col + row
                    grid(rowIndex, 2) = "OuTube-" & sel.Key.ToString
                    grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, sel.Length)
                    grid(rowIndex, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, sel.EquivalentLength)
                    row += 1
                Next

                col += (row + 1)
            End If

            If 0 < calc.TubingSystem.Branches.Count Then
                grid(col, 2) = "Branches"
                col += 1
                grid(col, 2) = "No"
                grid(col, 3) = "Unit Name"
                grid(col, 4) = "Model Name"
                grid(col, 5) = "First Branch"
                grid(col, 6) = "Equiv Len."
                col += 1

                row = 0
                For Each sel As Branch In calc.TubingSystem.Branches
                    rowIndex = col + row
                    grid(rowIndex, 2) = "Branch" & sel.Key.ToString
                    grid(rowIndex, 4) = sel.ModelName
                    ' A branch's equivalent length comes from the connection model, not from the
                    ' branch object itself.
                    grid(rowIndex, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, calc.TubingSystem.Connection.GetObjectEquivalentLength(sel))
                    row += 1
                Next

                col += (row + 1)
            End If

            If 0 < calc.TubingSystem.OuConnectBranches.Count Then
                grid(col, 2) = "OU-Connected Branches"
                col += 1
                grid(col, 2) = "No"
                grid(col, 3) = "Unit Name"
                grid(col, 4) = "Model Name"
                grid(col, 6) = "Equiv Len."
                col += 1

                row = 0
                For Each sel As Branch In calc.TubingSystem.OuConnectBranches
                    rowIndex = col + row
                    grid(rowIndex, 2) = "OuBranch" & sel.Key.ToString
                    grid(rowIndex, 4) = sel.ModelName
                    grid(rowIndex, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, calc.TubingSystem.Connection.GetObjectEquivalentLength(sel))
                    row += 1
                Next

                col += (row + 1)
            End If

            If 0 < calc.TubingSystem.HeaderJoints.Count Then
                grid(col, 2) = "Headers"
                col += 1
                grid(col, 2) = "No"
                grid(col, 4) = "Model Name"
                grid(col, 5) = "Equiv Len."
                col += 1
                row = 0
                For Each sel As HeaderJoint In calc.TubingSystem.HeaderJoints
                    rowIndex = col + row
                    grid(rowIndex, 2) = "Header-" & sel.Key.ToString
                    grid(rowIndex, 4) = sel.ModelName
                    grid(rowIndex, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, calc.TubingSystem.Connection.GetObjectEquivalentLength(sel))
                    row += 1
                Next

                col += row + 2
            End If

            If 0 < calc.TubingSystem.FlowSelectors.Count Then
                grid(col, 2) = "FS Units"
                col += 1

                grid(col, 2) = "No"
                grid(col, 4) = "Model Name"
                grid(col, 5) = "Equiv Len."
                col += 1
                row = 0

                For Each sel As FlowSelector In calc.TubingSystem.FlowSelectors
                    rowIndex = col + row
                    grid(rowIndex, 2) = "FSUnit-" & sel.Key.ToString
                    grid(rowIndex, 4) = sel.ModelName
                    grid(rowIndex, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, calc.TubingSystem.Connection.GetObjectEquivalentLength(sel))
                    row += 1
                Next

                col += row + 2
            End If

            ' Piping-route section. Each indoor unit takes two rows. The first row holds its name,
            ' its real and equivalent lengths, and the names of the route items from column 6 on.
            ' The second row holds each route item's equivalent length under its name.
            grid(col, 2) = ""
            grid(col, 3) = "Real Len."
            grid(col, 4) = "Equiv. Len."
            grid(col, 6) = "Piping Route"

            row = 1
            For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Cool
                If de.Key = "total" Then
                    Continue For
                End If

                ' Two rows per unit, counted from row 1, so the first unit is at col + 2 and the
                ' row right under the header stays empty. For example, with the header on row 100,
                ' units start at rows 102, 104 and 106.
                rowIndex = col + row * 2

                grid(rowIndex, 2) = "IndoorUnit-" & row.ToString
                ' The TubingSystem computes the farthest real length for this unit.
                Dim maxLen As Decimal = calc.TubingSystem.GetIndoorUnitFarthestRealLength(de.Value.iu)
                grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecText(PhysicalUnitType.Length, maxLen)

                grid(rowIndex, 4) = If(IsNumeric(de.Value.H_室外_室内_配管相当長), _
                            CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecText(PhysicalUnitType.Length, de.Value.H_室外_室内_配管相当長), "")

                Dim colIndex As Integer = 6
                Dim obj As Object = Nothing
                Dim piping As Decimal = Nothing

                If 0 < de.Value.iu.InItems.Count Then
                    obj = de.Value.iu.InItems.Item(0)
                Else
                    obj = calc.TubingSystem.MainTube
                End If

                Dim iuPathList As ArrayList = Nothing

                ' getIUtoOUConnectList fills iuPathList by reference with the objects on the path
                ' between this indoor unit and the outdoor side. It returns False when it can't
                ' build that path.
                If calc.getIUtoOUConnectList(calc.TubingSystem, de.Value.iu, iuPathList) Then

                    If iuPathList.Count <> 0 Then
                        ' Consumes the list from the front. It stops at the first outdoor unit, or
                        ' when colIndex reaches the grid's column count, so route cells never go
                        ' past the last column. Items of other object types are removed without
                        ' taking a column.
                        Do Until 0 >= iuPathList.Count OrElse colIndex >= grid.Cols.Count

                            obj = iuPathList.Item(0)
                            piping = 0
                            Dim isPathItem As Boolean = True

                            Select Case GlobalModule.GetObjectType(obj)
                                Case ObjectTypeKeys.室外機
                                    Exit Do
                                Case ObjectTypeKeys.室内機
                                    grid(rowIndex, colIndex) = "IndoorUnit-" & DirectCast(obj, IndoorUnit).Key.ToString

                                Case ObjectTypeKeys.配管
                                    If DirectCast(obj, Tube).IsOuConnect Then
                                        grid(rowIndex, colIndex) = "OU_Tube-" & DirectCast(obj, Tube).Key.ToString
                                    Else
                                        grid(rowIndex, colIndex) = "Tube-" & DirectCast(obj, Tube).Key.ToString
                                    End If

                                Case ObjectTypeKeys.分岐菅
                                    If DirectCast(obj, Branch).IsOuConnect Then
                                        grid(rowIndex, colIndex) = "OU_Branch-" & DirectCast(obj, Branch).Key.ToString
                                    Else
                                        grid(rowIndex, colIndex) = "Branch-" & DirectCast(obj, Branch).Key.ToString
                                    End If
                                Case ObjectTypeKeys.ヘッダー
                                    grid(rowIndex, colIndex) = "Header-" & DirectCast(obj, HeaderJoint).Key.ToString

                                Case ObjectTypeKeys.電磁弁
                                    grid(rowIndex, colIndex) = "FS-" & DirectCast(obj, FlowSelector).Key.ToString
                                Case Else
                                    isPathItem = False

                            End Select

                            If isPathItem Then
                                ' Tubes report their own equivalent length. Branches, headers,
                                ' flow selectors and indoor units are measured through the
                                ' connection model.
                                If GlobalModule.GetObjectType(obj) = ObjectTypeKeys.配管 Then
                                    piping = DirectCast(obj, Tube).EquivalentLength
                                Else
                                    piping = calc.TubingSystem.Connection.GetObjectEquivalentLength(obj)
                                End If

                                grid(rowIndex + 1, colIndex) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, piping)

                                colIndex += 1
                            End If

                            iuPathList.RemoveAt(0)
                        Loop

                    ElseIf Not calc.TubingSystem.MainTube Is Nothing Then
                        ' An empty path falls back to the main tube, or to "Direct To OU" when the
                        ' system has no main tube. The same fallback applies when the path can't
                        ' be built.
                        grid(rowIndex, 6) = "Tube-" & calc.TubingSystem.MainTube.Key.ToString
                        grid(rowIndex + 1, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, calc.TubingSystem.MainTube.EquivalentLength)
                    Else
                        grid(rowIndex, 6) = "Direct To OU"
                    End If
                Else
                    If Not calc.TubingSystem.MainTube Is Nothing Then
                        grid(rowIndex, 6) = "Tube-" & calc.TubingSystem.MainTube.Key.ToString
                        grid(rowIndex + 1, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, calc.TubingSystem.MainTube.EquivalentLength)
                    Else
                        grid(rowIndex, 6) = "Direct To OU"
                    End If
                End If
                row += 1

            Next

            ' Skips the two-row unit blocks plus the header and spacer rows.
            col += (calc.Result_Cool.Count * 2 + 3)

            grid(col, 2) = "Indoor Unit Elevation Each Other"

            ' en ends as the highest indoor elevation and ex as the lowest, and their difference
            ' is the spread shown. For example, elevations 2, -1 and 5 give 5 - (-1) = 6. With no
            ' indoor units, both stay 0.
            Dim setFirst As Boolean = True
            Dim en As Decimal = 0
            Dim ex As Decimal = 0
            For Each sel As IndoorUnit In calc.TubingSystem.IndoorUnits
                If setFirst Then
                    setFirst = False
                    en = sel.Elevation
                    ex = sel.Elevation
                Else
                    en = Math.Max(en, sel.Elevation)
                    ex = Math.Min(ex, sel.Elevation)
                End If
            Next

            grid(col, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText _
                            (PhysicalUnitType.Length, Math.Abs(en - ex))

            col += 2

            row = 1

            ' Cooling capacity section, one five-row block per unit. The first row holds the
            ' formula name and text, the second the inputs and factors, and the remaining rows
            ' stay blank.
            grid(col, 2) = "Cooing"
            col += 1

            grid(col, 2) = "IndoorUnit(temp)"
            ' Fresh-air systems label the temperature column OWBT and use the fresh-air formula.
            ' Other systems use IWBT and the outdoor master's FormulaA.
            If _ts.SystemDivision.IsFreshAir Then
                grid(col, 3) = "OWBT"
            Else
                grid(col, 3) = "IWBT"
            End If

            grid(col, 4) = "Correction"
            grid(col, 5) = "Std Capacity"
            grid(col, 6) = "Std CapacityRank"


            grid(col, 9) = "PipeLength"
            grid(col, 10) = "Fan"
            grid(col, 11) = "Altitude"
            grid(col, 12) = "Corrected(1)"

            col += 1

            row = 1

            For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Cool
                If de.Key = "total" Then
                    Continue For
                End If

                ' For example, with col = 200, unit 1 starts at row 200, unit 2 at 205 and unit 3
                ' at 210.
                rowIndex = col + (row - 1) * 5

                grid(rowIndex, 2) = "Indoor Unit-" & row.ToString

                str = ""
                ' Units with no cooling capacity get only "-" in the formula column.
                If 0 < de.Value.iu.Master(False).coolCapacity Then


                    If _ts.SystemDivision.IsFreshAir Then
                        grid(rowIndex, 4) = "formulaA[AllFresh]"
                        ' GetFormulaFreshAir and GetFormula fill str and return True when they can
                        ' render the formula. Otherwise the formula range is left empty. The text
                        ' covers columns E to N (5 to 14).
                        If FixedActualCapacityCalculations.GetFormulaFreshAir(_ts.Document.AppConfig.FirstRegiron, True, de.Value.E_室内温度, str) Then
                            SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, str, forExcel)
                        End If
                    Else
                        grid(rowIndex, 4) = "formulaA[" & OU.FormulaA & "]"
                        If FixedActualCapacityCalculations.GetFormula(OU.FormulaA, de.Value.E_室内温度, "IWBT", de.Value.E_室内温度, str, "", Nothing, "", Nothing) Then
                            SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, str, forExcel)
                        End If
                    End If

                    rowIndex += 1

                    grid(rowIndex, 2) = ""
                    grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Temperature, de.Value.E_室内温度)
                    ' Cooling shows 室内温度FactorNoSoft, while the heating section shows
                    ' 室内温度FactorOrg. Factors are printed with five decimals.
                    grid(rowIndex, 4) = de.Value.室内温度FactorNoSoft.ToString("0.00000")
                    grid(rowIndex, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.Master(False).coolCapacity)
                    grid(rowIndex, 6) = de.Value.iu.Master(False).capacityRank

                    grid(rowIndex, 9) = de.Value.配管Factor.ToString("0.00000")
                    grid(rowIndex, 10) = de.Value.FanFactor.ToString("0.00000")
                    grid(rowIndex, 11) = de.Value.AltitudeFactor.ToString("0.00000")
                    ' The column headed "Corrected(1)" shows the unit's capabilityCooling.
                    grid(rowIndex, 12) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.capabilityCooling)

                    rowIndex += 1
                Else
                    grid(rowIndex, 4) = "-"
                    rowIndex += 1
                End If

                rowIndex += 1
                row += 1
            Next

            ' Advances by the full five-row reservation for every key, so the "Capacity Sum" row
            ' follows all the blocks.
            col += (calc.Result_Cool.Count * 5)

            grid(col, 4) = "Capacity Sum"
            grid(col, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, sumIU_Cool)

            ' Heating capacity section with the same five-row layout. Units marked IsCoolingOnly
            ' get no block.
            If Not isCoolOnlyMode Then

                row = 1
                grid(col, 2) = "Heating"
                col += 1
                grid(col, 2) = "IndoorUnit(temp)"

                If _ts.SystemDivision.IsFreshAir Then
                    grid(col, 3) = "ODT"
                Else
                    grid(col, 3) = "IDBT"
                End If


                grid(col, 4) = "Correction"
                grid(col, 5) = "Std Capacity"
                grid(col, 6) = "Std CapacityRank"

                grid(col, 9) = "PipeLength"
                grid(col, 10) = "Fan"
                grid(col, 11) = "Altitude"
                grid(col, 12) = "Corrected(1)"

                col += 1

                row = 1

                For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Heat
                    If de.Key = "total" Then
                        Continue For
                    End If

                    ' Skipped units don't advance row, so heating blocks are packed together. The
                    ' "Indoor Unit-n" numbers count only heating-capable units, so they can differ
                    ' from the cooling numbers for the same unit.
                    If Not de.Value.iu.IsCoolingOnly Then
                        rowIndex = col + (row - 1) * 5

                        grid(rowIndex, 2) = "Indoor Unit-" & row.ToString

                        If Not de.Value.iu.IsCoolingOnly AndAlso Decimal.Zero < de.Value.iu.Master(False).HeatCapacity(calc.TubingSystem.UseHeatMax) Then


                            str = ""
                            If _ts.SystemDivision.IsFreshAir Then
                                grid(rowIndex, 4) = "formulaF[AllFresh]"
                                If FixedActualCapacityCalculations.GetFormulaFreshAir(_ts.Document.AppConfig.FirstRegiron, False, de.Value.E_室内温度, str) Then
                                    SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, str, forExcel)
                                End If
                            Else
                                grid(rowIndex, 4) = "formulaF[" & OU.FormulaF & "]"
                                If FixedActualCapacityCalculations.GetFormula(OU.FormulaF, de.Value.E_室内温度, "IWBT", de.Value.E_室内温度, str, "", Nothing, "", Nothing) Then
                                    SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, str, forExcel)
                                End If
                            End If

                            rowIndex += 1

                            grid(rowIndex, 2) = ""
                            grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Temperature, de.Value.E_室内温度)
                            grid(rowIndex, 4) = de.Value.室内温度FactorOrg.ToString("0.00000")
                            grid(rowIndex, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.Master(False).HeatCapacity(calc.TubingSystem.UseHeatMax))
                            grid(rowIndex, 6) = de.Value.iu.Master(False).capacityRank

                            grid(rowIndex, 9) = de.Value.配管Factor.ToString("0.00000")
                            grid(rowIndex, 10) = de.Value.FanFactor.ToString("0.00000")
                            grid(rowIndex, 11) = de.Value.AltitudeFactor.ToString("0.00000")

                            grid(rowIndex, 12) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.capabilityHeating)

                            rowIndex += 1
                        Else
                            grid(rowIndex, 4) = " - "
                            rowIndex += 1
                        End If

                        row += 1
                        rowIndex += 1

                    End If
                Next

                ' Advances five rows for every key, as in cooling, even when blocks were skipped.
                ' Reserved rows that were not used stay blank.
                col += (calc.Result_Cool.Count * 5)

                grid(col, 4) = "Capacity Sum"
                grid(col, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, sumIU_Heat)

            Else
                ' Without heating, col moves only one row past the cooling "Capacity Sum" row.
                col += 1

            End If

            row = 1

            ' The title goes one row above col, on a row the cursor has already passed, and the
            ' subtitle goes on col itself.
            grid(col - 1, 2) = "Cooing"
            grid(col, 2) = "IndoorUnit(Pipe Length & Elevation)"
            col += 1

            ' Text merged over columns D to G (4 to 7) shows how the elevation-corrected length is
            ' formed.
            SetJoinCell(grid, col, Cols2.D, Cols2.G, "L' = [Length] + [Elevetion Factor] * [Elevation]", forExcel)

            col += 1

            grid(col, 2) = "IndoorUnit"
            grid(col, 3) = "Pipe Length(org)"
            grid(col, 4) = "Elevation"
            grid(col, 5) = "Elevation Factor"
            grid(col, 6) = "Pipe Length(+Elevation)"
            grid(col, 7) = "Pipe Length Factor"
            col += 1

            row = 1
            ' Cooling pipe section, one seven-row block per unit. The block holds a DZ formula
            ' row, a D formula row, a D2I row when the master has FormulaD2I, and a value row. A
            ' failed lookup shows "No Formula" for DZ and "Can't get Formula" for the other
            ' formulas.
            For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Cool
                If de.Key = "total" Then
                    Continue For
                End If

                rowIndex = col + (row - 1) * 7

                grid(rowIndex, 2) = "Indoor Unit-" & row.ToString

                If 0 < de.Value.iu.Master(False).coolCapacity Then
                    grid(rowIndex, 4) = "formulaDZ[" & OU.FormulaDZ & "]"
                    str = ""
                    ' DZ is called with H_室外_室内_配管相当長 and I_室外上_室内下_落差. D is called with
                    ' J_室外_室内_落差考慮配管長 in both value positions.
                    If FixedActualCapacityCalculations.GetFormula(OU.FormulaDZ, de.Value.H_室外_室内_配管相当長, "L", de.Value.I_室外上_室内下_落差, str, "", Nothing, "", Nothing) Then
                        SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, str, forExcel)
                    Else
                        SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, "No Formula", forExcel)
                    End If

                    rowIndex += 1

                    grid(rowIndex, 4) = "formulaD[" & OU.FormulaD & "]"
                    str = ""
                    If FixedActualCapacityCalculations.GetFormula(OU.FormulaD, de.Value.J_室外_室内_落差考慮配管長, "L", de.Value.J_室外_室内_落差考慮配管長, str, "", Nothing, "", Nothing) Then
                        SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, str, forExcel)
                    Else
                        SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, "Can't get Formula", forExcel)
                    End If

                    rowIndex += 1

                    If Not String.IsNullOrEmpty(OU.FormulaD2I) Then

                        grid(rowIndex, 4) = "formulaD2I[" & OU.FormulaD2I & "]"

                        str = ""

                        ' D2I gets 配管FactorOrg and 室内温度Factor, and each value is also written into
                        ' its label with five decimals.
                        If FixedActualCapacityCalculations.GetFormula(OU.FormulaD2I, de.Value.配管FactorOrg, "PipeLengthFactor:" & de.Value.配管FactorOrg.ToString("0.00000"), de.Value.配管FactorOrg, str, "IWBT Factor:" & de.Value.室内温度Factor.ToString("0.00000"), de.Value.室内温度Factor, "", Nothing) Then
                            SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, str, forExcel)
                        Else
                            SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, "Can't get Formula", forExcel)
                        End If

                        rowIndex += 1
                    End If

                    grid(rowIndex, 2) = ""
                    grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, de.Value.H_室外_室内_配管相当長)
                    grid(rowIndex, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, de.Value.I_室外上_室内下_落差)
                    ' I_室外上_室内下_落差補正 is printed as a bare five-decimal number, while the lengths
                    ' carry unit text.
                    grid(rowIndex, 5) = de.Value.I_室外上_室内下_落差補正.ToString("0.00000")
                    grid(rowIndex, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, de.Value.J_室外_室内_落差考慮配管長)

                    grid(rowIndex, 7) = de.Value.配管FactorOrg.ToString("0.00000")
                Else
                    grid(rowIndex, 4) = " - "
                End If
                row += 1
            Next

            ' Skips the seven-row reservation for every key, plus one spacer row.
            col += ((calc.Result_Cool.Count * 7) + 1)

            If Not isCoolOnlyMode Then

                grid(col, 2) = "Heating"
                col += 1

                grid(col, 2) = "IndoorUnit"
                grid(col, 3) = "Pipe Length(org)"
                grid(col, 4) = "Elevation"
                grid(col, 5) = "Elevation Factor"
                grid(col, 6) = "Pipe Length(+Elevation)"
                grid(col, 7) = "Pipe Length Factor"
                col += 1

                row = 1
                For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Heat
                    If de.Key = "total" Then
                        Continue For
                    End If

                    If Not de.Value.iu.IsCoolingOnly Then
                        rowIndex = col + (row - 1) * 6

                        grid(rowIndex, 2) = "Indoor Unit-" & row.ToString

                        If Not de.Value.iu.IsCoolingOnly AndAlso Decimal.Zero < de.Value.iu.Master(False).HeatCapacity(calc.TubingSystem.UseHeatMax) Then


                            grid(rowIndex, 4) = "formulaIZ[" & OU.FormulaIZ & "]"
                            str = ""
                            If FixedActualCapacityCalculations.GetFormula(OU.FormulaIZ, de.Value.H_室外_室内_配管相当長, "L", de.Value.I_室外上_室内下_落差, str, "", Nothing, "", Nothing) Then
                                SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, str, forExcel)
                            Else
                                SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, "No Formula", forExcel)
                            End If
                            rowIndex += 1

                            grid(rowIndex, 4) = "formulaI[" & OU.FormulaI & "]"
                            str = ""
                            If FixedActualCapacityCalculations.GetFormula(OU.FormulaI, de.Value.J_室外_室内_落差考慮配管長, "L", de.Value.J_室外_室内_落差考慮配管長, str, "", Nothing, "", Nothing) Then
                                SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, str, forExcel)
                            Else
                                SetJoinCell(grid, rowIndex, Cols2.E, Cols2.N, "Can't get Formula", forExcel)
                            End If

                            rowIndex += 1

                            grid(rowIndex, 2) = ""
                            grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, de.Value.H_室外_室内_配管相当長)
                            grid(rowIndex, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, de.Value.I_室外上_室内下_落差)
                            grid(rowIndex, 5) = de.Value.I_室外上_室内下_落差補正.ToString("0.00000")
                            grid(rowIndex, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, de.Value.J_室外_室内_落差考慮配管長)
                            ' The heating value row shows 配管FactorNoSoft where the cooling section
                            ' shows 配管FactorOrg.
                            grid(rowIndex, 7) = de.Value.配管FactorNoSoft.ToString("0.00000")

                            rowIndex += 1
                        Else
                            grid(rowIndex, 4) = " - "
                        End If

                        row += 1

                    End If
                Next

                ' Unlike the cooling section, this step uses the number of heating blocks actually
                ' written. For example, 3 heating-capable units leave row at 4, so col moves 3 × 6
                ' + 2 = 20 rows.
                col += ((row - 1) * 6 + 2)
            End If

            '------------------------------------------------------------------------------
            '室内機補正
            '------------------------------------------------------------------------------

            grid(col, 2) = "IndoorUnit Fan Factor"
            ' Fan factors appear on the left (columns 3 to 6) and altitude factors on the right
            ' (columns 7 and 8), one row per unit.
            grid(col, 7) = "IndoorUnit Altitude Factor"
            col += 1

            grid(col, 3) = "Setting"
            grid(col, 4) = "Cooling"
            grid(col, 5) = "Sensible"
            If Not isCoolOnlyMode Then
                grid(col, 6) = "Heating"
            End If
            grid(col, 7) = "Cooling"
            If Not isCoolOnlyMode Then
                grid(col, 8) = "Heating"
            End If
            col += 1

            row = 1
            ' Cooling fills columns 3, 4, 5 and 7 on row col + row - 1.
            For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Cool
                If de.Key = "total" Then
                    Continue For
                End If

                rowIndex = col + row - 1

                grid(rowIndex, 2) = "Indoor Unit-" & row.ToString

                'Indoor Unit
                grid(rowIndex, 3) = de.Value.Fan補正設定.ToString()

                grid(rowIndex, 4) = de.Value.FanFactor.ToString("0.00000")
                grid(rowIndex, 5) = de.Value.FanSensibleFactor.ToString("0.00000")
                grid(rowIndex, 7) = de.Value.AltitudeFactor.ToString("0.00000")

                row += 1
            Next

            If Not isCoolOnlyMode Then

                row = 1
                ' Heating values share the cooling rows. row advances for every key, including
                ' cooling-only units, whose heating cells stay blank. The rows line up only if
                ' Result_Heat lists its keys in the same order as Result_Cool.
                For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Heat
                    If de.Key = "total" Then
                        Continue For
                    End If

                    rowIndex = col + row - 1

                    If Not de.Value.iu.IsCoolingOnly Then

                        grid(rowIndex, 6) = de.Value.FanFactor.ToString("0.00000")
                        grid(rowIndex, 8) = de.Value.AltitudeFactor.ToString("0.00000")
                    End If

                    row += 1
                Next

            End If

            ' row is one past the last unit here. For example, 3 units leave row at 4, col moves
            ' 5, and two blank rows follow the last unit.
            col += (row + 1)


            '------------------------------------------------------------------------------
            '室外機能力比計算
            '------------------------------------------------------------------------------
            If calc.TubingSystem.IsLC OrElse calc.TubingSystem.IsRAC Then
                grid(col, 2) = "TubingSystem Sensible"
                col += 1

                grid.Rows.Count += 1

                ' FormulaSensibleLC is evaluated with the cooling wet-bulb of the inner design
                ' condition. The factor cell shows SystemSensibleFactor as the result holds it.
                grid(col, 3) = "FormulaSensibleLC[" & OU.FormulaSensibleLC & "]"
                str = ""
                If FixedActualCapacityCalculations.GetFormula(OU.FormulaSensibleLC, calc.TubingSystem.InnerDesignCondition.WB.Cooling, _
                            "WBT", calc.TubingSystem.InnerDesignCondition.WB.Cooling, _
                            str, "", Nothing, "", Nothing) Then
                    SetJoinCell(grid, col, Cols2.D, Cols2.N, str, forExcel)
                End If

                col += 1

                grid.Rows.Count += 1
                grid(col, 3) = "WBT"
                grid(col, 4) = "Factor"

                col += 1
                grid.Rows.Count += 1

                grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Temperature, calc.TubingSystem.InnerDesignCondition.WB.Cooling)
                grid(col, 4) = calc.ResultOU_Cool.SystemSensibleFactor

                col += 2
                grid.Rows.Count += 2
            End If

            'ODB

            grid(col, 2) = "Outdoor Templature"
            col += 1

            ' Outdoor temperature block: a formula row merged over D to N, then a header row and a
            ' value row. FormulaB uses the cooling dry-bulb of the outer design condition.
            grid(col, 3) = "FormulaB[" & OU.FormulaB & "]"
            str = ""
            If FixedActualCapacityCalculations.GetFormula(OU.FormulaB, calc.TubingSystem.OuterDesignCondition.DB.Cooling, _
                        "ODBT", calc.TubingSystem.OuterDesignCondition.DB.Cooling, _
                        str, "", Nothing, "", Nothing) Then
                SetJoinCell(grid, col, Cols2.D, Cols2.N, str, forExcel)
            End If
            col += 1

            grid(col, 3) = "ODBT"
            grid(col, 4) = "Factor"
            col += 1

            grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Temperature, calc.TubingSystem.OuterDesignCondition.DB.Cooling)
            grid(col, 4) = calc.ResultOU_Cool.ODB_Factor
            col += 2

            If Not isCoolOnlyMode Then
                ' Heating uses FormulaG_High when the system has HighHeating set, and FormulaG
                ' otherwise. Both use the heating wet-bulb of the outer design condition. The
                ' value row shows ODB_FactorOrg of the heating result.
                If calc.TubingSystem.HighHeating Then
                    grid(col, 3) = "FormulaG_High[" & OU.FormulaG_High & "]"
                    str = ""
                    If FixedActualCapacityCalculations.GetFormula(OU.FormulaG_High, calc.TubingSystem.OuterDesignCondition.WB.Heating, _
                                "OWBT", calc.TubingSystem.OuterDesignCondition.WB.Heating, _
                                str, "", Nothing, "", Nothing) Then
                        SetJoinCell(grid, col, Cols2.D, Cols2.N, str, forExcel)
                    End If
                Else
                    grid(col, 3) = "FormulaG[" & OU.FormulaG & "]"
                    str = ""
                    If FixedActualCapacityCalculations.GetFormula(OU.FormulaG, calc.TubingSystem.OuterDesignCondition.WB.Heating, _
                                "OWBT", calc.TubingSystem.OuterDesignCondition.WB.Heating, _
                                str, "", Nothing, "", Nothing) Then
                        SetJoinCell(grid, col, Cols2.D, Cols2.N, str, forExcel)
                    End If
                End If
                col += 1

                grid(col, 3) = "OWBT"
                grid(col, 4) = "Factor"
                col += 1

                grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Temperature, calc.TubingSystem.OuterDesignCondition.WB.Heating)
                grid(col, 4) = calc.ResultOU_Heat.ODB_FactorOrg

                col += 1
            End If

            'D-F-DZ,DZ-F-DI表示
            SetJoinCell(grid, col, Cols2.B, Cols2.N, "OutdoorUnit Pipe Length/Height Factor", forExcel)

            col += 1

            ' Outdoor pipe-factor block for cooling. The formula list in the header includes
            ' FormulaD2O only when the master defines one.
            grid(col, 3) = "Cooling"

            If Not String.IsNullOrEmpty(OU.FormulaD2O) Then
                grid(col, 4) = "Formula[" & OU.FormulaD & "/" & OU.FormulaDZ & "/" & OU.FormulaD2O & "]"
            Else
                grid(col, 4) = "Formula[" & OU.FormulaD & "/" & OU.FormulaDZ & "]"
            End If
            col += 1

            grid(col, 5) = "Length(Original)"
            grid(col, 6) = "H2"
            grid(col, 7) = "Length(Height Completed)"
            col += 1

            ' These rows read the _calc field instead of the calc argument. Both callers set _calc
            ' from _ts.Calculation just before dataLoad, so the two refer to the same result.
            grid(col, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, _calc.ResultOU_Cool.PipeLengthMax)
            grid(col, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, _calc.ResultOU_Cool.PipeH2)
            grid(col, 7) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, _calc.ResultOU_Cool.PipeLengthCorrected)
            col += 1

            grid(col, 4) = "DZ Formula"
            str = ""
            ' DZ is evaluated at PipeH2 and D at PipeLengthMax. A failed lookup prints "Can't get
            ' Formula" in the E to N range.
            If FixedActualCapacityCalculations.GetFormula(OU.FormulaDZ, _calc.ResultOU_Cool.PipeH2, _
                                                    "H2", _calc.ResultOU_Cool.PipeH2, str, "", Nothing, "", Nothing) Then
                SetJoinCell(grid, col, Cols2.E, Cols2.N, str, forExcel)
            Else
                SetJoinCell(grid, col, Cols2.E, Cols2.N, "Can't get Formula", forExcel)
            End If

            col += 1

            grid(col, 4) = "DZ Factor = "
            grid(col, 5) = _calc.ResultOU_Cool.PipeH_Factor.ToString("0.00000")

            col += 1

            grid(col, 4) = "D Formula = "
            str = ""
            If FixedActualCapacityCalculations.GetFormula(OU.FormulaD, _calc.ResultOU_Cool.PipeLengthMax, _
                                                        "Length", _calc.ResultOU_Cool.PipeLengthMax, str, "", Nothing, "", Nothing) Then
                SetJoinCell(grid, col, Cols2.E, Cols2.N, str, forExcel)
            Else
                SetJoinCell(grid, col, Cols2.E, Cols2.N, "Can't get Formula", forExcel)
            End If

            col += 1

            grid(col, 4) = "D Factor = "
            grid(col, 5) = _calc.ResultOU_Cool.Pipe_FactorOrg.ToString("0.00000")

            col += 1

            ' D2O gets three inputs from the cooling result: Pipe_FactorOrg, IT_FactorOrg and
            ' ODB_Factor, each with its value in the label. Both branches advance one row, so a
            ' system without D2O leaves that row blank.
            If Not String.IsNullOrEmpty(OU.FormulaD2O) Then
                grid(col, 4) = "D2O Formula = "
                str = ""
                If FixedActualCapacityCalculations.GetFormula(OU.FormulaD2O, _calc.ResultOU_Cool.Pipe_FactorOrg, _
                                                            "PipeOrg:" & _calc.ResultOU_Cool.Pipe_FactorOrg.ToString("0.00000"), _calc.ResultOU_Cool.Pipe_FactorOrg, str, _
                                                            "IU Temp:" & _calc.ResultOU_Cool.IT_FactorOrg.ToString("0.00000"), _calc.ResultOU_Cool.IT_FactorOrg, _
                                                            "OU Temp:" & _calc.ResultOU_Cool.ODB_Factor.ToString("0.00000"), _calc.ResultOU_Cool.ODB_Factor) Then
                    SetJoinCell(grid, col, Cols2.E, Cols2.N, str, forExcel)
                Else
                    SetJoinCell(grid, col, Cols2.E, Cols2.N, "Can't get Formula", forExcel)
                End If
                col += 1
            Else
                col += 1

            End If

            If Not isCoolOnlyMode Then

                grid(col, 3) = "Heating"
                grid(col, 4) = "Formula[" & OU.FormulaI & "/" & OU.FormulaIZ & "]"

                grid(col, 5) = "Length(Original)"
                grid(col, 6) = "H2"
                grid(col, 7) = "Length(Height Completed)"
                col += 1

                grid(col, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, _calc.ResultOU_Heat.PipeLengthMax)
                grid(col, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, _calc.ResultOU_Heat.PipeH2)
                grid(col, 7) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Length, _calc.ResultOU_Heat.PipeLengthCorrected)

                col += 1

                grid(col, 4) = "IZ Formula"
                str = ""
                If FixedActualCapacityCalculations.GetFormula(OU.FormulaIZ, _calc.ResultOU_Heat.PipeH2, _
                                                        "H2", _calc.ResultOU_Heat.PipeH2, str, "", Nothing, "", Nothing) Then
                    SetJoinCell(grid, col, Cols2.F, Cols2.N, str, forExcel)
                Else
                    SetJoinCell(grid, col, Cols2.F, Cols2.N, "can't get Formula", forExcel)
                End If

                col += 1

                grid(col, 4) = "IZ Factor = "
                grid(col, 5) = _calc.ResultOU_Heat.PipeH_Factor.ToString("0.00000")
                col += 1

                grid(col, 4) = "I Formula"
                str = ""
                If FixedActualCapacityCalculations.GetFormula(OU.FormulaI, _calc.ResultOU_Heat.PipeLengthMax, _
                                                            "Length", _calc.ResultOU_Heat.PipeLengthMax, str, "", Nothing, "", Nothing) Then
                    SetJoinCell(grid, col, Cols2.F, Cols2.N, str, forExcel)
                Else
                    SetJoinCell(grid, col, Cols2.F, Cols2.N, "can't get Formula", forExcel)
                End If

                col += 1

                grid(col, 4) = "I Factor = "
                grid(col, 5) = _calc.ResultOU_Heat.Pipe_FactorOrg.ToString("0.00000")

                ' Two increments leave one blank row before the defrost block.
                col += 1

                col += 1

            End If

            If Not isCoolOnlyMode Then

                ' The defrost block exists only when heating is shown. FormulaK is evaluated with
                ' the heating wet-bulb of the outer design condition.
                grid(col, 2) = "Defrost Factor(Heat Only)"
                col += 1

                grid(col, 3) = "FormulaK[" & OU.FormulaK & "]"
                str = ""
                If FixedActualCapacityCalculations.GetFormula(OU.FormulaK, calc.TubingSystem.OuterDesignCondition.WB.Heating, _
                            "IWBT", calc.TubingSystem.OuterDesignCondition.WB.Heating, _
                            str, "", Nothing, "", Nothing) Then
                    SetJoinCell(grid, col, Cols2.D, Cols2.N, str, forExcel)
                End If
                col += 1

                grid(col, 3) = "OWBT"
                grid(col, 4) = "Factor"
                col += 1

                grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Temperature, calc.TubingSystem.OuterDesignCondition.WB.Heating)
                grid(col, 4) = calc.ResultOU_Heat.Defrost_Factor.ToString("0.00000")
                col += 2
            End If

            '------------------------------------------------------------------------------
            '高度補正係数
            '------------------------------------------------------------------------------
            grid(col, 2) = "Altitude Factor"
            ' Altitude factors of the outdoor results: cooling in column 4, and heating in column
            ' 5 when heating is shown.
            grid(col, 4) = "Cool"

            If Not isCoolOnlyMode Then
                grid(col, 5) = "Heat"
            End If

            col += 1

            grid(col, 4) = calc.ResultOU_Cool.Altitude_Factor.ToString("0.00000")

            If Not isCoolOnlyMode Then
                grid(col, 5) = calc.ResultOU_Heat.Altitude_Factor.ToString("0.00000")
            End If
            col += 2

            '------------------------------------------------------------------------------
            '　室外機式選定
            '------------------------------------------------------------------------------
            grid(col, 2) = "OutdoorUnit Selection"
            col += 1

            'Cool
            grid(col, 3) = "Cool OU Std"
            grid(col, 4) = "   IU Std Sum"

            'Heat
            grid(col, 5) = "Heat OU Std"
            grid(col, 6) = "   IU Std Sum"

            ' Each pair shows an outdoor capacity next to the indoor sum it is compared with:
            ' standard cooling and heating first, then corrected cooling and heating.
            grid(col, 7) = "Cool OU Corr"
            grid(col, 8) = "   IU CorrSum"
            grid(col, 9) = "Heat OU Corr"
            grid(col, 10) = "   IU CorrSum"
            col += 1

            Dim sumIUStd_Cool As Decimal = 0
            Dim sumIUStd_Heat As Decimal = 0
            Dim sumIUCorr_COOL As Decimal = 0
            Dim sumIUCorr_Heat As Decimal = 0

            ' Iterates the indoor units themselves and looks up their results by Key.ToString, so
            ' both results must hold an entry for every indoor unit. Corrected cooling per unit is
            ' capacity × 室内温度Factor × 配管Factor × FanFactor; for example, 5.6 × 0.98 × 0.95 × 1.0 =
            ' 5.2136. Cooling-only units add nothing to the heating sums.
            For Each iu As IndoorUnit In calc.TubingSystem.IndoorUnits
                Dim res As CalculationActualCapacity.calcIUResult = calc.Result_Cool(iu.Key.ToString)
                Dim resHeat As CalculationActualCapacity.calcIUResult = calc.Result_Heat(iu.Key.ToString)

                sumIUStd_Cool += iu.Master(False).coolCapacity
                sumIUCorr_COOL += (iu.Master(False).coolCapacity * res.室内温度Factor * res.配管Factor * res.FanFactor)

                If Not iu.IsCoolingOnly Then
                    sumIUStd_Heat += iu.Master(False).HeatCapacity(calc.TubingSystem.UseHeatMax)
                    sumIUCorr_Heat += (iu.Master(False).HeatCapacity(calc.TubingSystem.UseHeatMax) * resHeat.室内温度Factor * resHeat.配管Factor * resHeat.FanFactor)
                End If


            Next

            ' The outdoor standard capacity comes from the set unit when there is one, otherwise
            ' from the master of OutdoorUnits.Typical.
            If calc.TubingSystem.SetOutdoorUnit IsNot Nothing Then
                grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.TubingSystem.SetOutdoorUnit.coolCapacity)
                If Not isCoolOnlyMode Then
                    grid(col, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.TubingSystem.SetOutdoorUnit.heatCapacity(calc.TubingSystem.UseHeatMax))
                End If
            Else
                grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.TubingSystem.OutdoorUnits.Typical().Master.coolCapacity)
                If Not isCoolOnlyMode Then
                    grid(col, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.TubingSystem.OutdoorUnits.Typical().Master.heatCapacity(calc.TubingSystem.UseHeatMax))
                End If
            End If
            grid(col, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, sumIUStd_Cool)
            grid(col, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, sumIUStd_Heat)

            ' Corrected and CorrectedIUSum are taken from the outdoor results as they are, not
            ' recomputed here.
            grid(col, 7) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Cool.Corrected)
            grid(col, 8) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Cool.CorrectedIUSum)
            grid(col, 9) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Heat.Corrected)
            grid(col, 10) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Heat.CorrectedIUSum)

            col += 1

            ' DiversityDashValue of the cooling and heating results, printed as percentages with
            ' two decimals.
            grid(col, 3) = calc.ResultOU_Cool.DiversityDashValue.ToString("0.00") & "%"
            grid(col, 4) = calc.ResultOU_Heat.DiversityDashValue.ToString("0.00") & "%"
            col += 2

            ' SLC block. ix walks the left block (columns 3 to 7) while col walks the Diversity
            ' Dash block (columns 9 to 13) from the same starting row, so the two sit side by
            ' side. Starting at row C, the left block ends on C + 3 and the right block on C + 4,
            ' and col then moves to C + 6.
            Dim ix As Integer = col

            grid(ix, 3) = "Cool SLC"
            ' IsUseMaximumBuildingDiversity switches the explanation text, the header, the indoor
            ' sum shown (corrected or standard) and the diversity cell. Without it, "0.00000" is
            ' printed in place of MaximumBuildingDiversity.
            If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                SetJoinCell(grid, col, Cols2.D, Cols2.G, "Outdoor Corrected/Total corrected Indoor Capability * Bld.Diversity", forExcel)
            Else
                SetJoinCell(grid, col, Cols2.D, Cols2.G, "Outdoor Corrected/Total Std Indoor Capability * Bld.Diversity", forExcel)
            End If
            ix += 1

            grid(ix, 4) = "OU Capacity"
            If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                grid(ix, 5) = "IU Correct Sum"
            Else
                grid(ix, 5) = "IU Std Sum"
            End If
            grid(ix, 6) = "Bld. Diversity"
            ix += 1

            grid(ix, 3) = "Std Diversity"
            grid(ix, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Cool.Corrected)

            If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                grid(ix, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, sumIUCorr_COOL)
            Else
                grid(ix, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, sumIUStd_Cool)
            End If

            If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                grid(ix, 6) = Me._ts.MaximumBuildingDiversity.ToString("0.00000")
            Else
                grid(ix, 6) = "0.00000"
            End If
            ix += 1

            grid(ix, 4) = "SLC="
            ' CalcSLC and FinalSLC are shown exactly as the cooling result holds them. The arrow
            ' text between them describes the step from one to the other.
            grid(ix, 5) = calc.ResultOU_Cool.CalcSLC.ToString("0.00000")
            grid(ix, 6) = "→(if 1< SLC, then 1)"
            grid(ix, 7) = calc.ResultOU_Cool.FinalSLC.ToString("0.00000")

            grid(col, 9) = "Diversity Dash"
            If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                SetJoinCell(grid, col, Cols2.J, Cols2.N, "Outdoor Corrected/Total corrected Indoor Capability * Bld.Diversity", forExcel)
            Else
                SetJoinCell(grid, col, Cols2.J, Cols2.N, "Outdoor Corrected/Total Std Indoor Capability * Bld.Diversity", forExcel)
            End If
            col += 1

            grid(col, 10) = "Std Diversity"
            grid(col, 11) = "Bld. Diversity"
            grid(col, 13) = "calc IWBT"
            col += 1

            grid(col, 10) = calc.ResultOU_Cool.StdDiversityValue.ToString("0.00000")
            If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                grid(col, 11) = Me._ts.MaximumBuildingDiversity.ToString("0.00000")
            Else
                grid(col, 11) = "0.00000"
            End If
            col += 1

            ' FormulaE is evaluated at the cooling StdDiversityValue, and its text is merged over
            ' K to N (11 to 14).
            grid(col, 10) = "Formula[" & OU.FormulaE & "]"
            str = ""
            If FixedActualCapacityCalculations.GetFormula(OU.FormulaE, calc.ResultOU_Cool.StdDiversityValue, _
                        "Diversity:" & calc.ResultOU_Cool.StdDiversityValue.ToString("0.00000"), calc.ResultOU_Cool.StdDiversityValue, _
                        str, "", Nothing, "", Nothing) Then
                SetJoinCell(grid, col, Cols2.K, Cols2.N, str, forExcel)
            Else
                SetJoinCell(grid, col, Cols2.K, Cols2.N, "Can't get Formula", forExcel)
            End If

            col += 1

            grid(col, 10) = "DiversityDash="
            ' DiversityDashFactor and FinalDiversityFactor are shown as the result provides them.
            grid(col, 11) = calc.ResultOU_Cool.DiversityDashFactor.ToString("0.00000")
            grid(col, 12) = "→(if Div < 1, then 1)"
            grid(col, 13) = calc.ResultOU_Cool.FinalDiversityFactor.ToString("0.00000")

            col += 2

            ' Heating SLC uses the same side-by-side layout, with the heating sums and FormulaJ.
            ' It has no "Std Diversity" label, and it advances col by only one row at its end.
            If Not isCoolOnlyMode Then
                ix = col

                grid(ix, 3) = "Heat SLC"
                If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                    SetJoinCell(grid, col, Cols2.D, Cols2.G, "Outdoor Corrected/Total corrected Indoor Capability * Bld.Diversity", forExcel)
                Else
                    SetJoinCell(grid, col, Cols2.D, Cols2.G, "Outdoor Corrected/Total Std Indoor Capability * Bld.Diversity", forExcel)
                End If
                ix += 1

                grid(ix, 4) = "OU Capacity"
                If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                    grid(ix, 5) = "IU Correct Sum"
                Else
                    grid(ix, 5) = "IU Std Sum"
                End If
                grid(ix, 6) = "Bld. Diversity"
                ix += 1

                grid(ix, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Heat.Corrected)
                If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                    grid(ix, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, sumIUCorr_Heat)
                Else
                    grid(ix, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, sumIUStd_Heat)
                End If
                If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                    grid(ix, 6) = Me._ts.MaximumBuildingDiversity.ToString("0.00000")
                Else
                    grid(ix, 6) = "0.00000"
                End If
                ix += 1

                grid(ix, 4) = "SLC="
                grid(ix, 5) = calc.ResultOU_Heat.CalcSLC.ToString("0.00000")
                grid(ix, 6) = "→(if 1< SLC, then 1)"
                grid(ix, 7) = calc.ResultOU_Heat.FinalSLC.ToString("0.00000")

                grid(col, 9) = "Diversity Dash"
                If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                    SetJoinCell(grid, col, Cols2.J, Cols2.N, "Outdoor Corrected/Total corrected Indoor Capability * Bld.Diversity", forExcel)
                Else
                    SetJoinCell(grid, col, Cols2.J, Cols2.N, "Outdoor Corrected/Total Std Indoor Capability * Bld.Diversity", forExcel)
                End If
                col += 1

                grid(col, 10) = "Std Diversity"
                grid(col, 11) = "Bld. Diversity"
                col += 1

                grid(col, 10) = calc.ResultOU_Heat.StdDiversityValue.ToString("0.00000")
                If calc.TubingSystem.IsUseMaximumBuildingDiversity Then
                    grid(col, 11) = Me._ts.MaximumBuildingDiversity.ToString("0.00000")
                Else
                    grid(col, 11) = "0.00000"
                End If
                col += 1

                grid(col, 10) = "Formula[" & OU.FormulaJ & "]"
                str = ""
                If FixedActualCapacityCalculations.GetFormula(OU.FormulaJ, calc.ResultOU_Heat.StdDiversityValue, _
                            "Diversity", calc.ResultOU_Heat.StdDiversityValue, _
                            str, "", Nothing, "", Nothing) Then
                    SetJoinCell(grid, col, Cols2.K, Cols2.N, str, forExcel)
                Else
                    SetJoinCell(grid, col, Cols2.K, Cols2.N, "Can't get Formula", forExcel)
                End If

                col += 1

                grid(col, 10) = "DiversityDash="
                grid(col, 11) = calc.ResultOU_Heat.DiversityDashFactor.ToString("0.00000")
                grid(col, 12) = "→(if Div < 1, then 1)"
                grid(col, 13) = calc.ResultOU_Heat.FinalDiversityFactor.ToString("0.00000")

                col += 1
            End If

            'OutdoorUnit Total Selection
            col += 1

            ' Total correction: one row of factors per mode, ending with the corrected capacity in
            ' column 12. The heating row adds the defrost factor in column 8.
            grid(col, 2) = "OutdoorUnit Total Correction"
            col += 1

            grid(col, 2) = ""
            grid(col, 3) = "Std Capacity"
            grid(col, 4) = "IWBT Factor"
            grid(col, 5) = "ODBT Factor"
            grid(col, 6) = "Piping Factor"
            grid(col, 7) = "Divercity Factor"
            grid(col, 9) = "Altitude Factor"
            grid(col, 12) = "Correct Capacity"
            col += 1

            grid(col, 2) = "Cooling"
            ' Standard capacities here come from the OU master chosen in the outdoor section.
            grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, OU.CoolCapacity)
            grid(col, 4) = calc.ResultOU_Cool.IT_Factor.ToString("0.00000")
            grid(col, 5) = calc.ResultOU_Cool.ODB_Factor.ToString("0.00000")
            grid(col, 6) = calc.ResultOU_Cool.Pipe_Factor.ToString("0.00000")
            grid(col, 7) = calc.ResultOU_Cool.DiversityDashFactor.ToString("0.00000")
            grid(col, 9) = calc.ResultOU_Cool.Altitude_Factor.ToString("0.00000")
            grid(col, 12) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Cool.Corrected)
            col += 1

            If Not isCoolOnlyMode Then

                grid(col, 2) = ""
                grid(col, 3) = ""
                grid(col, 4) = "IDBT Factor"
                grid(col, 5) = "ODBT Factor"
                grid(col, 6) = "Piping Factor"
                grid(col, 7) = "Divercity Factor"
                grid(col, 8) = "Defrost Factor"
                grid(col, 9) = "Altitude Factor"
                grid(col, 12) = "Correct Capacity"
                col += 1

                grid(col, 2) = "Heating"
                grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, OU.heatCapacity(calc.TubingSystem.UseHeatMax))
                grid(col, 4) = calc.ResultOU_Heat.IT_Factor.ToString("0.00000")
                grid(col, 5) = calc.ResultOU_Heat.ODB_Factor.ToString("0.00000")
                grid(col, 6) = calc.ResultOU_Heat.Pipe_Factor.ToString("0.00000")
                grid(col, 7) = calc.ResultOU_Heat.DiversityDashFactor.ToString("0.00000")

                grid(col, 8) = calc.ResultOU_Heat.Defrost_Factor.ToString("0.00000")

                grid(col, 9) = calc.ResultOU_Heat.Altitude_Factor.ToString("0.00000")
                grid(col, 12) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, calc.ResultOU_Heat.Corrected)
                col += 2

            Else
                col += 1

            End If

            'Indoor
            grid(col, 2) = "Indoor Sensible"
            col += 1

            ' Indoor sensible section, one row per unit. Each row shows the standard sensible
            ' capacity, the design temperatures, SHC and SHF, then a corrected sensible value, a
            ' ratio, and the final and required sensible capacities.
            grid(col, 2) = ""
            grid(col, 3) = "Standard SHC"
            grid(col, 4) = "Cooling DB"
            grid(col, 5) = "Cooling WB"
            grid(col, 6) = "SHC"
            grid(col, 7) = "SHF"
            grid(col, 8) = "Corrected"
            grid(col, 9) = "Dist"
            grid(col, 10) = "Proportional"
            grid(col, 11) = "FinalValue"
            grid(col, 12) = "Room Load"
            col += 1

            ' Declared here, but they are accumulated only in the Indoor Corrected(2) section,
            ' after the reset further down.
            Dim totalSHC_C As Decimal = 0
            Dim totalSHC_H As Decimal = 0

            Dim totalCapa_C As Decimal = 0
            Dim totalCapa_H As Decimal = 0

            row = 1
            For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Cool
                If de.Key = "total" Then
                    Continue For
                End If

                rowIndex = col + row - 1

                grid(rowIndex, 2) = "IndoorUnit-" & row.ToString
                grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.Master(False).SenesibleCapacity)
                grid(rowIndex, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Temperature, de.Value.iu.Temperature.DB.Cooling)
                grid(rowIndex, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Temperature, de.Value.iu.Temperature.WB.Cooling)
                grid(rowIndex, 6) = de.Value.SHC.ToString("0.00000")
                grid(rowIndex, 7) = de.Value.SHF.ToString("0.00000")

                ' Divides the fan and altitude factors out of the cooling capability, then applies
                ' SHF. For example, 5.0 / 1.0 / 0.98 × 0.75 ≈ 3.82653. FanFactor and
                ' AltitudeFactor must be nonzero, since Decimal division by zero throws.
                Dim seups As Decimal = de.Value.iu.capabilityCooling / de.Value.FanFactor / de.Value.AltitudeFactor * de.Value.SHF
                grid(rowIndex, 8) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, seups)
                ' isUseMaximumBuildingDiversity is the same member as
                ' IsUseMaximumBuildingDiversity, because VB names are case-insensitive.
                If Not calc.TubingSystem.isUseMaximumBuildingDiversity AndAlso Not de.Value.iu.CapabilityCooling = Decimal.Zero Then
                    ' The ratio is rounded to five decimals, matching the format shown. The zero
                    ' check above keeps this division from throwing.
                    Dim iud As Decimal = Decimal.Round((de.Value.iu.CorrectedCooling / de.Value.iu.CapabilityCooling), 5)

                    ' For example, a corrected capacity of 4.5 over a capability of 5.0 gives
                    ' 0.90000, and a corrected sensible value of 3.6 then gives a proportional
                    ' value of 3.24.
                    grid(rowIndex, 9) = iud.ToString("0.00000")
                    grid(rowIndex, 10) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.CorrectedSensible * iud)
                Else
                    ' When building diversity is in use, or the capability is zero, the ratio is
                    ' shown as 1 and the corrected sensible value is used unchanged.
                    grid(rowIndex, 9) = "1.00000"
                    grid(rowIndex, 10) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.CorrectedSensible)
                End If

                grid(rowIndex, 11) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.CorrectedSensible)
                grid(rowIndex, 12) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.RequiredSensible)

                row += 1
                rowIndex += 1

            Next

            ' Moves past all the unit rows and leaves one blank row.
            col += ((row - 1) + 1)

            'Revise Indoor Corrected Capacity 2
            grid(col, 2) = "Indoor Corrected(2)"
            col += 1

            ' Indoor Corrected(2), one row per unit. Each row shows the standard capacity, the
            ' corrected capability, the standard capacity scaled by the outdoor FinalSLC, the
            ' final corrected capacity and the required capacity. The sums follow directly under
            ' the last unit.
            grid(col, 2) = "Cooling"
            grid(col, 3) = "Standard"
            grid(col, 4) = "Correct(2)"
            grid(col, 5) = "Proportional"
            grid(col, 6) = "FinalValue"
            grid(col, 8) = "Room Load"
            col += 1


            totalSHC_C = 0
            totalSHC_H = 0

            totalCapa_C = 0
            totalCapa_H = 0

            row = 1
            For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Cool
                If de.Key = "total" Then
                    Continue For
                End If

                rowIndex = col + row - 1

                grid(rowIndex, 2) = "IndoorUnit-" & row.ToString
                grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.Master(False).coolCapacity)
                grid(rowIndex, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.CapabilityCooling)
                ' Proportional value = standard × FinalSLC; for example, 5.6 × 0.95 = 5.32.
                grid(rowIndex, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.Master(False).coolCapacity * calc.ResultOU_Cool.FinalSLC)
                grid(rowIndex, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.CorrectedCooling)
                grid(rowIndex, 8) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.RequiredCooling)

                totalCapa_C += de.Value.iu.Master(False).coolCapacity
                totalSHC_C += de.Value.iu.CorrectedCooling
                row += 1
                rowIndex += 1
            Next

            ' There is no spacer row, so the Sum row sits directly under the last unit.
            col += ((row - 1))

            grid(col, 2) = "Sum"
            grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, totalCapa_C)
            grid(col, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, totalSHC_C)

            If Not isCoolOnlyMode Then
                col += 2
                grid(col, 2) = "Heating"
                grid(col, 3) = "Standard"
                grid(col, 4) = "Correct(2)"
                grid(col, 5) = "Proportional"
                grid(col, 6) = "FinalValue"
                grid(col, 8) = "Room Load"
                col += 1

                totalSHC_H = 0

                totalCapa_H = 0

                row = 1
                For Each de As KeyValuePair(Of String, CalculationActualCapacity.calcIUResult) In calc.Result_Heat
                    If de.Key = "total" Then
                        Continue For
                    End If

                    ' Cooling-only units are left out and don't advance row, so the heating rows
                    ' are packed and the heating sum covers only heating-capable units.
                    If Not de.Value.iu.IsCoolingOnly Then

                        rowIndex = col + row - 1

                        grid(rowIndex, 2) = "IndoorUnit-" & row.ToString
                        grid(rowIndex, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.Master(False).HeatCapacity(calc.TubingSystem.UseHeatMax))
                        grid(rowIndex, 4) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.CapabilityHeating)
                        grid(rowIndex, 5) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.Master(False).HeatCapacity(calc.TubingSystem.UseHeatMax) * calc.ResultOU_Heat.FinalSLC)
                        grid(rowIndex, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.CorrectedHeating)
                        grid(rowIndex, 8) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, de.Value.iu.RequiredHeating)

                        totalCapa_H += de.Value.iu.Master(False).HeatCapacity(calc.TubingSystem.UseHeatMax)
                        totalSHC_H += de.Value.iu.CorrectedHeating
                        row += 1
                        rowIndex += 1
                    End If

                Next

                col += ((row - 1))

                grid(col, 2) = "Sum"
                grid(col, 3) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, totalCapa_H)
                grid(col, 6) = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecWithUnitText(PhysicalUnitType.Capacity, totalSHC_H)
            End If

            ' Column auto-sizing runs only for the screen grid.
            If forExcel = False Then
                grid.AutoSizeCols()
            End If

            ' The summary labels always describe _ts. The HP value comes from the set unit, else
            ' from the first outdoor unit's master, else the label is left empty.
            If _ts.SetOutdoorUnit IsNot Nothing Then
                _facilityHPDataLabel.Text = _ts.SetOutdoorUnit.capacityCode.ToString & "HP"
            Else
                If 0 < _ts.OutdoorUnits.Count Then
                    _facilityHPDataLabel.Text = _ts.OutdoorUnits.First.Master.capacityCode.ToString & "HP"
                Else
                    _facilityHPDataLabel.Text = ""
                End If
            End If

            _indoorUnitCountDataLabel.Text = _ts.IndoorUnits.Count
            _facilityNameDataLabel.Text = _ts.Text
            ' Shows the cooling and heating sums from Indoor Corrected(2) with the capacity unit
            ' text. In cool-only mode the heating sum stays 0, because its loop doesn't run.
            _indoorUnitCapacityDataLabel.Text = CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecText _
                            (PhysicalUnitType.Capacity, totalSHC_C) & " / " & _
                            CurrentDocument.UnitSetting.BaseUnitToUnitMaxDecText _
                            (PhysicalUnitType.Capacity, totalSHC_H) & " " & _
                            CurrentDocument.UnitSetting.GetUnitText(PhysicalUnitType.Capacity, False)

        End If
    End Sub

    ''' <summary>
    ''' Places formula text across columns colLeft to colRight of one row. On screen, the range is
    ''' merged and given the shared left-aligned "Lefty" style. For export, the text goes into the
    ''' leftmost cell only, with no merge. The merge shows on screen because dataLoad sets
    ''' AllowMerging to Custom first.
    ''' </summary>
    Private Sub SetJoinCell(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, _
                            ByVal row As Integer, _
                            ByVal colLeft As Integer, _
                            ByVal colRight As Integer, _
                            ByVal formula As String, _
                            ByVal ForExcel As Boolean)

        If ForExcel = False Then
            Dim cs As C1.Win.C1FlexGrid.CellStyle = Nothing

            Dim cr As C1.Win.C1FlexGrid.CellRange = _
                                grid.GetCellRange(row, colLeft, row, colRight)

            cr.Data = formula

            grid.MergedRanges.Add(cr)

            ' The style is created on the first call for a grid and reused after that.
            If grid.Styles.Contains("Lefty") Then
                cs = grid.Styles("Lefty")
            Else
                cs = grid.Styles.Add("Lefty")
                cs.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            End If

            cr.Style = cs
        Else
            grid(row, colLeft) = formula

        End If

    End Sub

    ''' <summary>
    ''' Reloads the screen grid for the newly selected system. Redraw is turned off during the load
    ''' so the grid isn't repainted for every cell written, and it is turned back on even when
    ''' nothing is selected.
    ''' </summary>
    Private Sub systemComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles systemComboBox.SelectedIndexChanged
        _resultGrid2.Redraw = False

        If systemComboBox.SelectedItem IsNot Nothing Then
            ' SelectedItem is an Object and is converted implicitly to TubingSystem. _calc must be
            ' set before dataLoad, which reads the field.
            _ts = systemComboBox.SelectedItem
            _calc = _ts.Calculation

            dataLoad(_calc, _resultGrid2, False)
        End If

        _resultGrid2.Redraw = True
    End Sub

    Private Sub closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeButton.Click
        Me.Close()
    End Sub

    Private Sub actualCapacity_Dialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub actualCapacity_Dialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Exports the report for the selected system. It asks for a target file, rebuilds the report
    ''' in _resultGridExcelOut with forExcel set to True (no merges, no auto-sizing), and saves that
    ''' grid as a sheet named "ActualCalc".
    ''' </summary>
    Private Sub _excelOutButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _excelOutButton.Click
        '-------------------------------------
        '出力前のダイアログ表示処理
        '-------------------------------------
        'dlgSaveFileアイコンのインスタンス生成
        Dim dlgSaveFile As New System.Windows.Forms.SaveFileDialog

        'デフォルト表示ファイル名指定
        dlgSaveFile.FileName = "ActualCalcDebugList.xlsx"
        'デフォルトの拡張子
        dlgSaveFile.DefaultExt = ".xlsx"

        'フィルタの指定
        dlgSaveFile.Filter = "Excelファイル(*.xlsx)|*.xlsx"

        ' Cancelling the dialog writes nothing; with no system selected, nothing is written
        ' either.
        If dlgSaveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then

            If systemComboBox.SelectedItem IsNot Nothing Then
                '------------------------------------------------------------------
                '内容作成
                '------------------------------------------------------------------
                _ts = systemComboBox.SelectedItem
                ' Same assignments as the selection handler, so _ts and _calc match the combo box
                ' before dataLoad runs.
                _calc = _ts.Calculation

                dataLoad(_calc, _resultGridExcelOut, True)

                '-------------------------------------
                '実際のEXCEL出力処理
                '-------------------------------------
                Try
                    ' The FileFlags values are bit flags, so Or combines them and both apply to
                    ' the save.
                    Call _resultGridExcelOut.SaveExcel(dlgSaveFile.FileName, "ActualCalc", C1.Win.C1FlexGrid.FileFlags.AsDisplayed Or C1.Win.C1FlexGrid.FileFlags.NoFreezing)

                Catch ex As Exception
                    ' Every exception from SaveExcel is reported with its own message.
                    MsgBox(ex.Message)

                End Try

            End If

        End If
    End Sub
End Class
