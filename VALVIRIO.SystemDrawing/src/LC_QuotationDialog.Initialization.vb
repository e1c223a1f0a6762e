' Builds the quotation dialog's selection grid and preselects the active system's current unit
' combination. The constructor copies region, cycle and system attributes from the document and
' its active system into fields, defines the row styles, and hands those fields to a DataManeger,
' which queries the data and fills the grid. The grid is then rebuilt: two fixed header rows, an
' icon column and a name column, then one group of unit-class columns for each split type. If a
' cell matches the system's existing outdoor unit, indoor unit, division, split type and unit
' class, it is checked and selected; otherwise the top cell gets focus. Grid and combo event
' handlers are detached while this runs, and Finally blocks reattach them.
Imports C1.Win.C1FlexGrid
Imports ST.SystemDrawing.MainWindow
Imports ST.SystemDrawing.MainWindow.CustomControl
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.CustomCodedOutdoorUnit

Partial Public Class LC_QuotationDialog
    Inherits DialogBase

    ''' <summary>
    ''' Starts as InProcess, and the constructor sets it to InProcess again as its last state
    ''' change.
    ''' </summary>
    Private _changeState As ChangeStates = ChangeStates.InProcess
    Private _seriesIduDic As Dictionary(Of Integer, List(Of FixedIndoorUnit)) = New Dictionary(Of Integer, List(Of FixedIndoorUnit))
    ''' <summary>
    ''' True only when the active system's division category is Midtemp. It picks the second header
    ''' title, the unit classes for each split type, and the column-width override in
    ''' DoAutoSizeColumns.
    ''' </summary>
    Private _isMidTemp As Boolean = False
    Private _called As CustomCalleds = CustomCalleds.Button

    Private _setLang As String = "" ''language setting
    ''' <summary>
    ''' Zero until the constructor copies values from the document properties or the active system.
    ''' Several of these fields are passed unchanged to the DataManeger constructor.
    ''' </summary>
    Private _rgn1st As GlobalModule.FirstRegionKeys = 0
    Private _rgn2nd As GlobalModule.SecondRegionKeys = 0
    Private _cycle As CycleKeys = 0
    Private _phase As GlobalModule.PhaseKeys = 0
    Private _lcType As GlobalModule.LCType = 0
    Private _stdAnti As Boolean = False
    Private _hvyAnti As Boolean = False
    Private _coolOnly As Boolean = False
    Private _unitType As UnitTypeKeys = 0
    Private _wireless As Boolean = False
    Private _differCombi As Boolean = False
    Private _orgUnitClassKey As FixedDatas.UnitClassKeys = 0

    ''' <summary>
    ''' The order of this array is the left-to-right order of the split-type column groups that
    ''' SetTitleSplitType builds.
    ''' </summary>
    Private _displaySplits As GlobalModule.LCType() = {GlobalModule.LCType.T1, GlobalModule.LCType.T2, GlobalModule.LCType.T3, GlobalModule.LCType.T4}

#Region "Window Attr"


#End Region

#Region "Ouder Window Style"
    '' 各行用 Style == 
    Private _colorEven As System.Drawing.Color = System.Drawing.Color.FromArgb(204, 255, 255)
    '' 各行用 Style <<
    Private _colorOdd As System.Drawing.Color = System.Drawing.SystemColors.Window

#End Region

#Region "split type names"
    Private _txtSingle As String = String.Empty
    Private _txtTwin As String = String.Empty
    Private _txtTriple As String = String.Empty
    Private _txtDoubleTwin As String = String.Empty
#End Region

    ''' <summary>
    ''' The called value decides whether the pipe-length inputs can be edited and whether the back
    ''' button is offered.
    ''' </summary>
    Public Sub New(ByVal lang As String, ByVal root As Root, sdoWrapper As SPGDSSdoWrapper, ByVal Document As VALVIRIO.SystemDrawing.Model.Document, ByVal called As CustomCalleds)

        MyBase.New(root, False)

        InitializeComponent()

        Me._called = called
        ' System enables the pipe-length panel and shows the back button, and Button disables and
        ' hides them. Any other value leaves both as the designer set them.
        Select Case called
            Case CustomCalleds.System
                GlobalModule.SetCtrlEnabled(Me._pipeLengthPanel, True)
                Me._backButton.Show()

            Case CustomCalleds.Button
                GlobalModule.SetCtrlEnabled(Me._pipeLengthPanel, False)
                Me._backButton.Hide()

        End Select


        Me.StartPosition = FormStartPosition.CenterScreen

        Me._sdoWrapper = sdoWrapper

        Me._activeSystem = Document.ActiveSystem
        Me._setLang = lang
        Me._root = root

        Me._document = Document
        Me._unitSet = Me._document.AppConfig.UnitSetting

        Me._rgn1st = Me._document.Properties.FirstRegion
        Me._rgn2nd = Me._document.Properties.SecondRegion
        Me._cycle = Me._document.Properties.Cycle

        If Me._activeSystem.SystemDivision IsNot Nothing Then
            ' The mid-temperature flag is fixed here, before SetTitleBase and SetTitleSplitType
            ' use it to build headers.
            Me._isMidTemp = (Me._activeSystem.SystemDivision.SystemCategoryKey = FixedDatas.TempCategoryKeys.Midtemp)
        End If


        If Me._activeSystem IsNot Nothing Then
            Me._sysDiv = Me._activeSystem.SystemDivision
            Me._phase = Me._activeSystem.PhazeType
            Me._stdAnti = Me._activeSystem.AntiCorrosion
            Me._hvyAnti = Me._activeSystem.HeavyAntiCorrosion
            Me._unitType = Me._activeSystem.UnitType
            Me._coolOnly = IsCoolingOnly(Me._unitType)
            Me._orgUnitClassKey = Me._activeSystem.UnitClassKey

            Me._lcType = Me._activeSystem.LcType
            Me._wireless = Me._activeSystem.LC_UseWireless
            Me._differCombi = Me._activeSystem.LC_DifferCombi

            ' When the system has no outdoor units, _orgOdu stays unset, so the preselection below
            ' falls back to the top cell.
            If Me._activeSystem.OutdoorUnits.Any Then

                Me._orgOdu = Me._activeSystem.OutdoorUnits.Typical.Master
            End If

            If Me._activeSystem.IndoorUnits.Any Then
                Me._orgIdu = Me._activeSystem.IndoorUnits.FirstOrDefault.Master(False)
            End If

            ' The dialog shows the system's manually entered main, branch and indoor connection
            ' pipe lengths.
            TextTools.SetNumValue(Me._mainPipeText, Me._activeSystem.ManualMainPipeLength)
            TextTools.SetNumValue(Me._brabchPipeText, Me._activeSystem.ManualBranchngPipeLength)
            TextTools.SetNumValue(Me._indoorPipeText, Me._activeSystem.ManualIndoorUnitConnectPipeLength)
        End If

        ' Existing grid styles are cleared before the five named styles below are added.
        Me._mainGrid.Styles.Clear()

        ''' even checker
        Me._styleEvenUnUsable = Me._mainGrid.Styles.Add("EvenUnUsable")
        ' The UnUsable styles hold text, and the CheckBox styles use Boolean data so the cell
        ' draws a check box. SetCellStyle chooses between them by row parity and by whether the
        ' cell carries an attribute.
        Me._styleEvenUnUsable.DataType = GetType(String)
        Me._styleEvenUnUsable.BackColor = Me._colorEven
        Me._styleEvenUnUsable.TextAlign = TextAlignEnum.CenterCenter

        ''' ood checker
        Me._styleOddUnUsable = Me._mainGrid.Styles.Add("OddUnUsable")
        Me._styleOddUnUsable.DataType = GetType(String)
        Me._styleOddUnUsable.BackColor = Me._colorOdd
        Me._styleOddUnUsable.TextAlign = TextAlignEnum.CenterCenter

        ''' even checker
        Me._styleEvenCheckBox = Me._mainGrid.Styles.Add("EvenCheckBox")
        Me._styleEvenCheckBox.DataType = GetType(Boolean)
        Me._styleEvenCheckBox.BackColor = Me._colorEven
        Me._styleEvenCheckBox.ImageAlign = ImageAlignEnum.CenterCenter
        Me._styleEvenCheckBox.TextAlign = TextAlignEnum.CenterCenter

        ''' ood checker
        Me._styleOddCheckBox = Me._mainGrid.Styles.Add("OddCheckBox")
        Me._styleOddCheckBox.DataType = GetType(Boolean)
        Me._styleOddCheckBox.BackColor = Me._colorOdd
        Me._styleOddCheckBox.ImageAlign = ImageAlignEnum.CenterCenter
        Me._styleOddCheckBox.TextAlign = TextAlignEnum.CenterCenter

        ''' image setting
        Me._styleIndoorUnitImg = Me._mainGrid.Styles.Add("IndoorUnitImg")
        Me._styleIndoorUnitImg.ImageAlign = ImageAlignEnum.CenterCenter
        Me._styleIndoorUnitImg.BackColor = Me._mainGrid.BackColor
        Me._styleIndoorUnitImg.TextAlign = TextAlignEnum.CenterCenter


        ' DataManeger receives the grid together with the copied system keys, so it must be
        ' created after all of those fields are set.
        Me._dataManeger = New DataManeger(Me._mainGrid, Me._sysDiv, Me._rgn2nd, Me._cycle, Me._phase, Me._stdAnti, Me._hvyAnti, Me._unitType, Me._wireless, Me._differCombi)

        Try
            ' The handlers are removed so that filling the data and the series combo does not fire
            ' selection or check events. The Finally block reattaches them even if the query
            ' throws.
            RemoveHandler Me._ouSeriesCombo.SelectedIndexChanged, AddressOf Me._ouSeriesCombo_SelectedIndexChanged
            RemoveHandler Me._mainGrid.CellChecked, AddressOf Me._mainGrid_CellChecked
            Me._dataManeger.DoQuery("")
            InitSeriesCombo()
        Finally
            AddHandler Me._ouSeriesCombo.SelectedIndexChanged, AddressOf Me._ouSeriesCombo_SelectedIndexChanged
            AddHandler Me._mainGrid.CellChecked, AddressOf Me._mainGrid_CellChecked
        End Try

        ' The base window setup runs first, and then the width and height from _formWidth and
        ' _formHeight replace whatever size it set.
        MyBase.initializeWindow(Me)

        With Me
            .Width = _formWidth
            .Height = _formHeight
        End With

        Try
            ' BeforeSelChange stays detached while the grid is rebuilt and the initial selection
            ' is made programmatically.
            RemoveHandler Me._mainGrid.BeforeSelChange, AddressOf Me._mainGrid_BeforeSelChange
            GridInitialize()
            GridSetData(Me._dataManeger)
            SetSelectedInfo(Nothing)

            ' Preselection needs both original units. The match also requires the same division
            ' key, split type and unit class as the active system.
            If Me._orgIdu IsNot Nothing AndAlso Me._orgOdu IsNot Nothing Then
                ''ok set data
                Dim attrs = From attr In Me._dataManeger.AllAttributes _
                            Where attr.CustomIdu.OutdoorUnitKey = Me._orgOdu.Key _
                              AndAlso attr.CustomIdu.IndoorUnitKey = Me._orgIdu.Key _
                              AndAlso attr.CustomSysDiv.Key = Me._orgIdu.Division.Key _
                              AndAlso attr.SplitType = Me._lcType _
                              AndAlso attr.UnitClassKey = Me._orgUnitClassKey

                If attrs.Any Then
                    ' If several attributes match, only the first one is used.
                    Dim attr As DataManeger.UCAttribute = attrs.FirstOrDefault
                    Dim cellRange As CellRange = attr.CellRange
                    If cellRange.IsValid Then
                        ''init cell range
                        Me._dataManeger.DeSelectAll(attr)
                        cellRange.Checkbox = CheckEnum.Checked
                        attr.Use = True
                        Me._mainGrid.Select(cellRange, True)
                        SetSelectedInfo(attr)
                    Else
                        ' A match whose cell range is invalid is handled the same way as no match
                        ' at all.
                        SetFucusTopCell()
                    End If
                Else
                    SetFucusTopCell()
                End If
            Else
                SetFucusTopCell()
            End If
        Finally
            AddHandler Me._mainGrid.BeforeSelChange, AddressOf Me._mainGrid_BeforeSelChange
        End Try

        ' These run after the selection because the OK button and the pipe panel state depend on
        ' what is selected.
        SetSystemInformations()
        SetOKBtnEnabled()
        SetPipelngPnlEnabled()

        Me._changeState = ChangeStates.InProcess
        Me._mainGrid.HighLight = HighLightEnum.WithFocus

    End Sub

    ''' <summary>
    ''' Every row and column is removed, then only the base header is rebuilt. The split-type
    ''' columns are added later by SetTitleSplitType.
    ''' </summary>
    Private Sub GridInitialize()
        Me._mainGrid.Cols.RemoveRange(0, Me._mainGrid.Cols.Count)
        Me._mainGrid.Rows.RemoveRange(0, Me._mainGrid.Rows.Count)

        ''init title
        SetTitleBase()


    End Sub

    Private Sub SetTitleBase()

        Dim titleRow_1 = Me._mainGrid.Rows.Add()
        Dim titleRow_2 = Me._mainGrid.Rows.Add()
        ' Both title rows become fixed rows, so Rows.Fixed is 2.
        Me._mainGrid.Rows.Fixed = Me._mainGrid.Rows.Count

        ''ood splity type title
        Dim iconCol = Me._mainGrid.Cols.Add()
        Dim oduNameCol = Me._mainGrid.Cols.Add()

        ''merge iconCol/TitleRow
        Me._mainGrid.AllowMerging = AllowMergingEnum.Custom
        ' With Custom merging, only ranges listed in MergedRanges merge. This range joins the icon
        ' column's two header cells vertically.
        Dim tmpCellRange As CellRange = Me._mainGrid.GetCellRange(titleRow_1.Index, iconCol.Index, titleRow_2.Index, iconCol.Index)

        Me._mainGrid.MergedRanges.Add(tmpCellRange)

        ''Setting ColWidth
        iconCol.TextAlignFixed = TextAlignEnum.CenterCenter
        iconCol.Width = _iconImageWidth
        iconCol.AllowResizing = False
        oduNameCol.TextAlignFixed = TextAlignEnum.CenterCenter
        oduNameCol.Width = _typeNameWidth
        oduNameCol.AllowResizing = False

        ''Set Column Title
        Me._mainGrid(titleRow_1.Index, oduNameCol.Index) = "Split type"
        ' The second header row's caption comes from one of two resource keys, chosen by the
        ' mid-temperature flag.
        If Me._isMidTemp = True Then

            Me._mainGrid(titleRow_2.Index, oduNameCol.Index) = Me.getString("D0005F0019")
        Else
            Me._mainGrid(titleRow_2.Index, oduNameCol.Index) = Me.getString("D0005F0020")
        End If

    End Sub

    ''' <summary>
    ''' split type title
    ''' </summary>
    ''' <param name="dataMngr"></param>
    ''' <remarks></remarks>
    Private Sub SetTitleSplitType(ByVal dataMngr As DataManeger)

        ' The index dictionary is rebuilt on every call. It maps each split type, then each unit
        ' class, to the grid column that represents it.
        _columnNdxDict = New Dictionary(Of GlobalModule.LCType, Dictionary(Of FixedDatas.UnitClassKeys, Integer))

        For Each lcType In _displaySplits

            Dim uClasses As FixedDatas.UnitClassKeys() = FixedDatas.GetUnitClassKeys(lcType, Me._isMidTemp)
            Dim uClassDic = New Dictionary(Of FixedDatas.UnitClassKeys, Integer)()

            ''type title attr
            ''start attr space
            Dim startIdx As Integer = Me._mainGrid.Cols.Count

            For Each uc In uClasses

                Dim newCol = Me._mainGrid.Cols.Add()
                ' Header row 1 shows the numeric value of the unit-class enum.
                Me._mainGrid(1, newCol.Index) = CInt(uc).ToString()
                newCol.TextAlignFixed = TextAlignEnum.CenterCenter
                uClassDic.Add(uc, newCol.Index)
            Next

            _columnNdxDict.Add(lcType, uClassDic)

            ''set splitType Name
            Dim cellRange = New CellRange()
            cellRange = Me._mainGrid.GetCellRange(0, startIdx, 0, startIdx + uClasses.Count - 1)
            Me._mainGrid(0, startIdx) = GetSplitTypeName(lcType)
            Me._mainGrid.MergedRanges.Add(cellRange)

        Next

        ' Auto-sizing starts at column 2, so the icon and name columns keep their fixed widths.
        DoAutoSizeColumns(2)

    End Sub

    Private Sub DoAutoSizeColumns(ByVal startColumn As Integer)

        ''Temporary MaxWidth
        Dim tmp As AnchorStyles = Me._mainGrid.Anchor
        Me._mainGrid.Anchor = AnchorStyles.None
        ' A start column outside the existing range is reset to 1.
        If startColumn > Me._mainGrid.Cols.Count - 1 OrElse startColumn < 0 Then startColumn = 1

        Dim midSingle = FixedDatas.GetMidTempSingleKeys

        For colIdx As Integer = startColumn To Me._mainGrid.Cols.Count - 1

            Me._mainGrid.AutoSizeCol(colIdx)

            ' For mid-temperature systems whose single keys lack Single_Mid, every sized column
            ' gets a fixed width. That width is 35 when _290Small is among the keys and
            ' _gridRowHeight otherwise.
            If Me._isMidTemp AndAlso (Not midSingle.Contains(FixedDatas.UnitClassKeys.Single_Mid)) Then
                If midSingle.Contains(FixedDatas.UnitClassKeys._290Small) Then
                    Me._mainGrid.Cols(colIdx).Width = 35
                Else
                    Me._mainGrid.Cols(colIdx).Width = _gridRowHeight
                End If
            End If

        Next

        ' The grid width is the sum of the displayed column widths plus 2, capped at
        ' _gridMaxWidth.
        Dim sumWidthCols As Integer = 0
        For Each col As Column In Me._mainGrid.Cols
            sumWidthCols = sumWidthCols + col.WidthDisplay
        Next

        Me._mainGrid.Width = sumWidthCols + 2

        If sumWidthCols > _gridMaxWidth Then
            Me._mainGrid.Width = _gridMaxWidth
        End If

        Dim sumHegihtRows As Integer = 0
        ' Only rows 0 to 10 are summed, because the loop exits after adding row 10.
        For idx As Integer = 0 To Me._mainGrid.Rows.Count - 1
            sumHegihtRows = sumHegihtRows + Me._mainGrid.Rows(idx).HeightDisplay
            If idx >= 10 Then Exit For
        Next

        Me._mainGrid.Height = sumHegihtRows + 2

        ' A summed height below _gridMaxHeight is raised to _gridMaxHeight, so the grid height
        ' never ends up smaller than that value.
        If sumHegihtRows < _gridMaxHeight Then
            Me._mainGrid.Height = _gridMaxHeight
        End If


        ''Return realAnchor
        Me._mainGrid.Anchor = tmp

        ' The original anchor is restored, and bottom anchoring is added only when the grid has
        ' more than 11 rows.
        If Me._mainGrid.Rows.Count <= 11 Then
            Return
        End If

        Me._mainGrid.Anchor = tmp Or AnchorStyles.Bottom

    End Sub

    Private Sub SetCellStyle(ByVal cellRange As C1.Win.C1FlexGrid.CellRange)

        If cellRange.IsValid = False Then Return
        ' Rows with an even index use the Even styles. For example, TopRow 2 gives 2 Mod 2 = 0 and
        ' the 204,255,255 background, while row 3 gets the window color.
        Dim isOddRow As Boolean = ((cellRange.TopRow Mod 2) = 0)
        Dim attr As Object = cellRange.UserData
        ' UserData of any type other than UCAttribute is treated as absent, so that cell gets an
        ' UnUsable style.
        If attr IsNot Nothing AndAlso Not (TypeOf attr Is DataManeger.UCAttribute) Then attr = Nothing

        Dim targetstyle As CellStyle = Nothing
        If attr IsNot Nothing Then
            targetstyle = Me._styleOddCheckBox
            If isOddRow Then
                targetstyle = Me._styleEvenCheckBox
            End If
        Else
            targetstyle = Me._styleOddUnUsable
            If isOddRow Then
                targetstyle = Me._styleEvenUnUsable
            End If
        End If

        cellRange.Style = targetstyle
    End Sub

End Class
