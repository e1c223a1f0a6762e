' Lets the user choose one outdoor/indoor unit combination from a grid built from the fixed LC
' detail table, and writes that choice and its pipe lengths into the document's active tubing
' system. The constructor prepares the grid styles and the columns (one group per split type, one
' column per capacity rank), and Load fills the rows through InithialGrid and getDataDic. The
' region and series combos rebuild the combination cells through GridSort and RefreshLowFactors.
' Checking a cell sets _selectDetail, and OK runs ConfirmChanged and then SaveData. _rowList,
' _sysDivs, _colList and _rowFactors share the same keys, so the row, column and cell lookups stay
' in step.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model


Public Class LC_QuotationGeneral
    Inherits DialogBase

    '========================================
    'Class Declare -->
    Private Class RowFactors
        ''' <summary>
        ''' Holds one entry per distinct key of system division, indoor-unit division, split type,
        ''' capacity rank and outdoor unit type. Callers add an entry only after Containts returns
        ''' False, so the first detail found for a key wins and later duplicates are dropped.
        ''' </summary>
        Private _fList As New List(Of RowFactor)
        Public Sub add(fact As RowFactor)
            _fList.Add(fact)
        End Sub
        Public Sub Clear()
            _fList.Clear()
        End Sub
        ''' <summary>
        ''' True when an entry matches all five keys. Entries whose Detail is Nothing never match,
        ''' because their outdoor unit type cannot be read.
        ''' </summary>
        Public Function Containts(sysDiv As FixedSystemDivision, iuDiv As FixedIndoorUnitDivision, split As GlobalModule.LCType, rank As Integer, type As UnitTypeKeys) As Boolean
            Return _fList.Where(Function(item) item.SysDiv.Equals(sysDiv) AndAlso item.IuDiv.Equals(iuDiv) AndAlso item.Split = split AndAlso item.Detail IsNot Nothing AndAlso item.Detail.OutdoorUnit.TypeEnum = type AndAlso item.Rank = rank).Any
        End Function
        ''' <summary>
        ''' Returns the detail of the first entry that matches all five keys, or Nothing when none
        ''' does. The grid uses Nothing to draw a plain, non-checkable cell.
        ''' </summary>
        Public Function GetDetail(sysDiv As FixedSystemDivision, iuDiv As FixedIndoorUnitDivision, split As GlobalModule.LCType, rank As Integer, type As UnitTypeKeys) As FixedLC_Detail
            Dim listFacts = _fList.Where(Function(item) item.SysDiv.Equals(sysDiv) AndAlso item.IuDiv.Equals(iuDiv) AndAlso item.Split = split AndAlso item.Detail.OutdoorUnit.TypeEnum = type AndAlso item.Rank = rank)
            If listFacts.Any Then
                Return listFacts.First.Detail
            End If
            Return Nothing
        End Function
    End Class
    ''' <summary>
    ''' One grid cell candidate: the row (SysDiv plus IuDiv), the column (Split plus Rank) and the
    ''' detail that the cell selects.
    ''' </summary>
    Private Class RowFactor
        Friend SysDiv As FixedSystemDivision = Nothing
        Friend IuDiv As FixedIndoorUnitDivision = Nothing
        ''' <summary>
        ''' Assigning Nothing to an enum or Integer field gives its default value, so Split starts
        ''' at the zero member and Rank at 0.
        ''' </summary>
        Friend Split As GlobalModule.LCType = Nothing
        Friend Rank As Integer = Nothing
        Friend Detail As FixedLC_Detail = Nothing
        Public Sub New()
            SysDiv = Nothing
            IuDiv = Nothing
            Split = Nothing
            Rank = Nothing
            Detail = Nothing
        End Sub
    End Class
    '<--- Class Declare
    '========================================


    '========================================
    'Const Declare -->
    Private Const RowHeight = 40
    ''' <summary>
    ''' Pixel widths. ColWidthLC and ColWidthSS are the rank column widths; _colWidth picks one in
    ''' the constructor according to _isLC.
    ''' </summary>
    Private Const TypeWidth = 100
    Private Const ImageWidth = 60
    Private Const ColWidthLC = 40
    Private Const ColWidthSS = 60
    ''' <summary>
    ''' Both header rows and the first three columns are fixed, so data starts at index 2 for rows
    ''' and index 3 for columns. gridCheck relies on these same literal values.
    ''' </summary>
    Private _colWidth As Integer = ColWidthLC
    '<--- Const Declare
    '========================================


    '========================================
    'Enum Declare -->
    Private Enum Rowkey
        Head1
        Head2
        DataFirst
    End Enum
    Private Enum Colkey
        Head
        DivName
        Image
        DataFirst
    End Enum
    '<--- Enum Declare
    '========================================


    '========================================
    'Variables Declare -->
    'Controls
    Private _chkWhite As CellStyle = Nothing  'チェックボックス表示用（白）
    ''' <summary>
    ''' Each style comes as a white and a light cyan pair; rows take them in turn by the parity of a
    ''' running row counter.
    ''' </summary>
    Private _chkCyan As CellStyle = Nothing   'チェックボックス表示用（薄水色）
    Private _objWhite As CellStyle = Nothing  '文字列表示用（白）
    Private _objCyan As CellStyle = Nothing   '文字列表示用（薄水色）
    Private _imgwhite As CellStyle = Nothing  '画像表示用（白）
    Private _imgCyan As CellStyle = Nothing   '画像表示用（薄水色）
    Private _racDivName As CellStyle = Nothing      'RAC用空調機タイプ名表示用
    Private _racDivNameCool As CellStyle = Nothing  'RAC用空調機タイプ名（冷房専用機）表示用

    ''' <summary>
    ''' The system being edited, its current division and the document's region and cycle. These
    ''' restrict which catalogue details can appear.
    ''' </summary>
    Private _ts As TubingSystem = Nothing
    Private _div As FixedSystemDivision = Nothing
    Private _isLC As Boolean = False
    Private _reg As GlobalModule.SecondRegionKeys = Nothing
    Private _cyc As CycleKeys = Nothing
    ''' <summary>
    ''' Maps a row-group key to its indoor-unit divisions, sorted by Order. In LC mode the key is
    ''' the division Order; otherwise it also carries the unit type (see racOffset).
    ''' </summary>
    Private _rowList As SortedList(Of Integer, List(Of FixedIndoorUnitDivision))
    ''' <summary>
    ''' Same keys as _rowList, mapping each to the system division whose name heads that row group.
    ''' </summary>
    Private _sysDivs As SortedList(Of Integer, FixedSystemDivision)
    ''' <summary>
    ''' Maps a split type to its distinct non-zero capacity ranks in ascending order. The column
    ''' layout and GetColIndex both walk this list.
    ''' </summary>
    Private _colList As SortedList(Of GlobalModule.LCType, List(Of Integer))
    Private _rowFactors As RowFactors = Nothing

    ''' <summary>
    ''' The combination that is currently checked. A preset can come in through the constructor, and
    ''' the grid rebuild clears it when it is no longer shown.
    ''' </summary>
    Private _selectDetail As FixedLC_Detail = Nothing
    Private _allItem As String = "" '「すべて」文字列
    Private _noneStr As String = "" '「なし」文字列
    ''' <summary>
    ''' Stays True from the constructor until the end of Load. While it is set, the combo and radio
    ''' handlers return at once, so setting their values during setup does not rebuild the grid.
    ''' </summary>
    Private _loading As Boolean = False
    ''' <summary>
    ''' Set only when a detail is passed in and the system is in DD mode. _callDetail then holds
    ''' that original detail, which later choices are compared against.
    ''' </summary>
    Private _callDD As Boolean = False
    Private _callDetail As FixedLC_Detail = Nothing

    Private _coolOnlyStr As String = ""   'Rac冷房専用機を示す文字列
    ''' <summary>
    ''' In non-LC mode the row key is Order + UnitType * racOffset. Example: Order 3 with a unit
    ''' type value of 2 gives 20003, and 20003 \ 10000 gives back 2. This holds while Order stays
    ''' below racOffset.
    ''' </summary>
    Private Const racOffset As Integer = 10000  'RAC用 行オフセット

    Public Enum ChangeStates
        none
        SplitChange
        UnitCombiChange
    End Enum
    Private _changeState As ChangeStates = ChangeStates.none
    ''' <summary>
    ''' Reports to the caller what OK decided: none, a split type change, or only a change of unit
    ''' combination.
    ''' </summary>
    Public ReadOnly Property ChangeState As ChangeStates
        Get
            Return _changeState
        End Get
    End Property
    '<--- Variables Declare
    '========================================


    '========================================
    'Constractor & Form_Load Procedure -->
    Public Sub New(root As Root, doc As Document, Optional detail As FixedLC_Detail = Nothing)
        MyBase.New(root, False)
        ' Raised before any control is touched, so events fired during construction and Load are
        ' ignored.
        _loading = True

        InitializeComponent()
        MyBase.initializeWindow(Me)
        _root = root
        _document = doc
        _ts = doc.ActiveSystem
        _div = _ts.SystemDivision
        _selectDetail = detail
        If detail IsNot Nothing Then
            ' Only in DD operation mode does the passed detail count as the starting point for
            ' change detection. In other modes it is only a preset selection.
            If _ts.OperationMode = OperationModeKeys.DD Then
                _callDetail = detail
                _callDD = True
            End If
        End If
        _isLC = _ts.IsLC
        '集中と変十でカラム幅Set
        _colWidth = If(_isLC, ColWidthLC, ColWidthSS)
        If _isLC Then
            Me.Width = 1135
        End If
        _reg = _document.Properties.SecondRegion
        _cyc = _document.Properties.Cycle
        _rowList = New SortedList(Of Integer, List(Of FixedIndoorUnitDivision))
        _sysDivs = New SortedList(Of Integer, FixedSystemDivision)
        _colList = New SortedList(Of GlobalModule.LCType, List(Of Integer))
        _rowFactors = New RowFactors
        _allItem = Me.getString("D0007F0010")
        _noneStr = Me.getString("D0020F0101")
        ' Suffix appended to division and model names of cool-only units, for example " (xxx)"
        ' with the localized text.
        _coolOnlyStr = " (" + Me.getString("D0081F0002") + ")"
        '初回のみ実施するGrid設定
        Me.GridInitFirst()
    End Sub

    ''' <summary>
    ''' Runs after the constructor: it fills the grid and sets the length controls for the first
    ''' time. Buttons depend on whether a detail was passed in; without one the user can go back and
    ''' edit lengths, and OK waits for a selection.
    ''' </summary>
    Private Sub LC_QuotationGeneral_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'グリッドデータの初期表示
        Me.InithialGrid()
        Me.LengthFactorControl(True)
        '「戻る」ボタンは外部から呼ばれていない場合のみ表示
        Me._backButton.Visible = (_selectDetail Is Nothing)
        Me._lengthGroup.Enabled = (_selectDetail Is Nothing)
        Me._okButton.Enabled = (_selectDetail IsNot Nothing)
        _loading = False
    End Sub

    ''' <summary>
    ''' One-time grid setup. Highlighting is turned off so the checkbox state alone shows the
    ''' selection, and the name and image columns are frozen along with the fixed ones. The eight
    ''' named styles are created here for later reuse.
    ''' </summary>
    Private Sub GridInitFirst()
        '選択時のハイライト
        Me._grid.HighLight = HighLightEnum.Never
        Me._grid.Cols.Frozen = Colkey.DataFirst
        Me._chkWhite = Me._grid.Styles.Add("bool_w")
        ' The Boolean data type makes the cell show a checkbox. EditCancel uses this data type to
        ' decide which cells may be edited.
        Me._chkWhite.DataType = GetType(Boolean)
        Me._chkWhite.Border.Style = BorderStyleEnum.Flat
        Me._chkWhite.Border.Color = Color.LightGray
        Me._chkWhite.ImageAlign = ImageAlignEnum.CenterCenter
        Me._chkWhite.BackColor = Color.White
        Me._chkCyan = Me._grid.Styles.Add("bool_c")
        Me._chkCyan.DataType = GetType(Boolean)
        Me._chkCyan.Border.Style = BorderStyleEnum.Flat
        Me._chkCyan.Border.Color = Color.LightGray
        Me._chkCyan.ImageAlign = ImageAlignEnum.CenterCenter
        Me._chkCyan.BackColor = Color.LightCyan
        Me._objWhite = Me._grid.Styles.Add("obj_w")
        Me._objWhite.DataType = GetType(Object)
        Me._objWhite.Border.Style = BorderStyleEnum.Flat
        Me._objWhite.Border.Color = Color.LightGray
        Me._objWhite.TextAlign = TextAlignEnum.CenterCenter
        Me._objWhite.WordWrap = True
        Me._objWhite.BackColor = Color.White
        Me._objCyan = Me._grid.Styles.Add("obj_c")
        Me._objCyan.DataType = GetType(Object)
        Me._objCyan.Border.Style = BorderStyleEnum.Flat
        Me._objCyan.Border.Color = Color.LightGray
        Me._objCyan.TextAlign = TextAlignEnum.CenterCenter
        Me._objCyan.WordWrap = True
        Me._objCyan.BackColor = Color.LightCyan
        Me._imgwhite = Me._grid.Styles.Add("pic_w")
        Me._imgwhite.DataType = GetType(Image)
        Me._imgwhite.Border.Style = BorderStyleEnum.Flat
        Me._imgwhite.Border.Color = Color.LightGray
        Me._imgwhite.ImageAlign = ImageAlignEnum.Scale
        Me._imgwhite.BackColor = Color.White
        Me._imgCyan = Me._grid.Styles.Add("pic_c")
        Me._imgCyan.DataType = GetType(Image)
        Me._imgCyan.Border.Style = BorderStyleEnum.Flat
        Me._imgCyan.Border.Color = Color.LightGray
        Me._imgCyan.ImageAlign = ImageAlignEnum.Scale
        Me._imgCyan.BackColor = Color.LightCyan
        Me._racDivName = Me._grid.Styles.Add("rac")
        Me._racDivName.DataType = GetType(Object)
        Me._racDivName.Border.Style = BorderStyleEnum.Flat
        Me._racDivName.Border.Color = Color.LightGray
        Me._racDivName.TextAlign = TextAlignEnum.LeftCenter
        Me._racDivName.BackColor = Color.LightYellow
        Me._racDivNameCool = Me._grid.Styles.Add("racCool")
        Me._racDivNameCool.DataType = GetType(Object)
        Me._racDivNameCool.Border.Style = BorderStyleEnum.Flat
        Me._racDivNameCool.Border.Color = Color.LightGray
        Me._racDivNameCool.TextAlign = TextAlignEnum.LeftCenter
        Me._racDivNameCool.BackColor = Color.PowderBlue

        Me._grid.Cols(Colkey.Head).Width = 10
        Me._grid.Cols(Colkey.DivName).Width = TypeWidth
        Me._grid.Cols(Colkey.Image).Width = ImageWidth
        ' Columns depend only on the fixed table and _isLC, so they are computed once here rather
        ' than on every filter change.
        GetColList()
    End Sub

    ''' <summary>
    ''' Gathers, for each split type, the capacity ranks of visible details whose system division
    ''' exists and is visible. Only RAC divisions count in LC mode and only GHP divisions otherwise.
    ''' No region, refrigerant or unit filters apply here, so the columns cover every rank that any
    ''' visible row could need.
    ''' </summary>
    Private Sub GetColList()
        Dim list As List(Of Integer)
        For Each setting In [FixedDatas].LC_Details
            If setting.HideFlag Then
                Continue For
            End If
            Dim rowDivision As FixedSystemDivision = Nothing
            If [FixedDatas].SystemDivisions.Contains(setting.DivisionKey) Then
                rowDivision = [FixedDatas].SystemDivisions(setting.DivisionKey)
            End If
            '空調システムdivisionが存在し、非表示の場合は無視
            If rowDivision Is Nothing OrElse rowDivision.HideFlag Then
                'しない
                Continue For
            End If

            '集中、変十共にRACのとき
            If _isLC Then
                If rowDivision.SystemModelKey <> SystemModels.RAC Then
                    Continue For
                End If
            Else
                '変十ではGHP
                If rowDivision.SystemModelKey <> SystemModels.GHP Then
                    Continue For
                End If
            End If

            ' The split type key is added before the rank check. A split type whose ranks are all
            ' 0 therefore gets an empty list, and InithialGrid draws no columns for it.
            Dim type = setting.SplitType
            If Not Me._colList.ContainsKey(type) Then
                Me._colList.Add(type, New List(Of Integer))
            End If
            ' Rank 0 gets no column, and repeated ranks are skipped so each rank appears once per
            ' split type.
            Dim col = setting.CapacityRank
            If col = 0 Then
                Continue For
            End If
            If Me._colList(type).Contains(col) Then
                Continue For
            End If
            Me._colList(type).Add(col)
        Next
        For Each list In Me._colList.Values
            list.Sort()
        Next
    End Sub

    ''' <summary>
    ''' Applies every fixed filter (division, system model, refrigerant, hidden flags, unit type in
    ''' LC mode, anti-corrosion, region key, cycle and phase) to the detail table. It fills
    ''' _rowList, _sysDivs and _rowFactors and collects the distinct filter regions and series for
    ''' the combos. Region and series themselves are not applied here; RefreshLowFactors applies
    ''' them later.
    ''' </summary>
    Private Sub getDataDic()
        '伝送レート、シリーズの候補を別途記憶
        Dim regionKeys As New List(Of String)
        Dim seriesKeys As New List(Of String)
        Me._regionCombo.Items.Clear()
        Me._seriesCombo.Items.Clear()
        For Each s In [FixedDatas].LC_Details
            If s.HideFlag Then
                Continue For
            End If
            'need LC分け
            If _isLC AndAlso Me._div IsNot Nothing AndAlso s.DivisionKey <> Me._div.Key Then
                Continue For
            End If

            '空調システムdivisionが存在し、非表示の場合は無視
            Dim rowDivision As FixedSystemDivision = Nothing
            If [FixedDatas].SystemDivisions.Contains(s.DivisionKey) Then
                rowDivision = [FixedDatas].SystemDivisions(s.DivisionKey)
            End If
            If rowDivision Is Nothing OrElse rowDivision.HideFlag Then
                'しない
                Continue For
            End If

            '空調システムdivisionが存在すれば、
            '集中、変十共にRACのとき
            If _isLC Then
                If rowDivision.SystemModelKey <> SystemModels.RAC Then
                    Continue For
                End If
                '冷媒の種類を表示
                If rowDivision.RefrigerantType <> Me._ts.RefrigerantTypeROM Then
                    Continue For
                End If
            Else
                '変十ではGHP
                If rowDivision.SystemModelKey <> SystemModels.GHP OrElse rowDivision.RefrigerantType <> _ts.SelectRefrigerantType Then
                    Continue For
                End If
            End If

            '室内ユニット等のオブジェクトを用意
            Dim rowOduObj As FixedOutdoorUnit = s.OutdoorUnit
            Dim rowIduObj As FixedIndoorUnit = s.IndoorUnit
            ' Looks up the indoor-unit division by key without a Contains check, unlike the system
            ' division lookup above.
            Dim rowIduDivision As FixedIndoorUnitDivision = [FixedDatas].IndoorUnitDivisions(rowIduObj.DivisionKey)
            Dim sType As UnitTypeKeys = Me._ts.UnitType

            '非表示指定の室内機、室外機が含まれていれば表示しない
            If rowOduObj.HideFlag OrElse rowIduObj.HideFlag OrElse rowIduDivision.HideFlag Then
                Continue For
            End If

            '製品区(空調機種)指定がある場合は、抽出指定されていないものは表示しない
            If _isLC Then
                ' In LC mode the outdoor unit type must equal the system's unit type. Otherwise
                ' every type is kept and separated by the row key instead.
                If rowOduObj.TypeEnum <> sType Then
                    Continue For
                End If
            End If

            '防錆品の指定があれば、そうでないものは表示を外す
            If Me._ts.AntiCorrosion AndAlso Not rowOduObj.IsAntiCorrosion Then
                Continue For
            End If

            '伝送レートの対象に室内機、室外機含まれているか？
            '伝送レートの対象にサイクル、位相指定の室内機、室外機含まれているか？
            If Not rowOduObj.RegionKeys.Contains(_reg) OrElse Not rowIduObj.RegionKeys.Contains(_reg) OrElse Not rowOduObj.Cycle.Contains(_cyc) OrElse Not rowIduObj.Cycle.Contains(_cyc) OrElse rowOduObj.Phase <> Me._ts.PhazeType Then
                Continue For
            End If

            Dim sysOrder As Integer = rowDivision.Order
            If Not _isLC Then
                ' Outside LC mode sType takes the detail's own outdoor unit type, so each type
                ' gets its own row group and its own factors.
                sType = CType(s.OutdoorUnit.TypeEnum, UnitTypeKeys)
                sysOrder += sType * racOffset
            End If
            If Not Me._rowList.ContainsKey(sysOrder) Then
                Me._rowList.Add(sysOrder, New List(Of FixedIndoorUnitDivision))
            End If
            If Not _sysDivs.ContainsKey(sysOrder) Then
                _sysDivs.Add(sysOrder, rowDivision)
            End If
            Dim row = Me._rowList(sysOrder)
            If Not row.Contains(rowIduDivision) Then
                row.Add(rowIduDivision)
            End If
            ' row points at the list stored in _rowList, so adding to it above updates the map in
            ' place.
            row = Nothing

            Dim rank As Integer = s.CapacityRank
            If _rowFactors.Containts(rowDivision, rowIduDivision, s.SplitType, rank, sType) = False Then
                Dim fact As New RowFactor
                fact.SysDiv = rowDivision
                fact.IuDiv = rowIduDivision
                fact.Split = s.SplitType
                fact.Rank = rank
                fact.Detail = s
                _rowFactors.add(fact)
            End If

            If Not String.IsNullOrEmpty(s.FilterRegion) AndAlso Not regionKeys.Contains(s.FilterRegion) Then
                '未登録の地域
                regionKeys.Add(s.FilterRegion)
            End If
            If Not String.IsNullOrEmpty(s.FilterSeries) AndAlso Not seriesKeys.Contains(s.FilterSeries) Then
                '未登録のシリーズ
                seriesKeys.Add(s.FilterSeries)
            End If
        Next

        '○行リストの並び順を変更
        For Each row In Me._rowList.Values
            ' The comparator subtracts Orders. Example: Orders 5 and 2 give 3, so the unit with
            ' Order 2 sorts first.
            row.Sort(Function(item1, item2) item1.Order - item2.Order)
        Next

        Me._regionCombo.Items.AddRange(regionKeys.ToArray)
        ' With exactly one candidate, the combo lists only that value and selects it. With none or
        ' several, the "all" entry is inserted first and selected. This runs while _loading is
        ' True, so no rebuild is triggered.
        If regionKeys.Count <> 1 Then
            Me._regionCombo.Items.Insert(0, Me._allItem)
        End If
        Me._regionCombo.SelectedIndex = 0
        Me._seriesCombo.Items.AddRange(seriesKeys.ToArray)
        If seriesKeys.Count <> 1 Then
            Me._seriesCombo.Items.Insert(0, Me._allItem)
        End If
        Me._seriesCombo.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Builds the whole grid once. It adds the rank columns under merged split-type headers, then
    ''' one row per indoor-unit division of each row group, with checkable cells where a factor
    ''' exists. Finally it applies or drops the preset selection. Redraw stays off until the end so
    ''' the many cell changes show at once.
    ''' </summary>
    Private Sub InithialGrid()
        Me._grid.Redraw = False
        getDataDic()

        '一旦列数を固定列＋2（名称、写真）に設定
        Dim maxCol = Me._grid.Cols.Fixed + 2
        Me._grid.Cols.Count = maxCol

        Me._grid.Rows(Rowkey.Head1).AllowMerging = True

        '列の設定
        For Each de In Me._colList
            If de.Value.Any Then
                ' Columns are added in _colList key order. Example: if the first split type has
                ' ranks 1, 2 and 3, they take columns 3, 4 and 5, and the Head1 cells 3 to 5 are
                ' merged under that type's label.
                Dim first = Me._grid.Cols.Count
                Dim end_ = first
                For Each colVal In de.Value
                    Dim newCol = Me._grid.Cols.Count
                    Me._grid.Cols.Count += 1
                    Me._grid.Cols(newCol).Width = Me._colWidth
                    Dim range = Me._grid.GetCellRange(Rowkey.Head2, newCol)
                    range.StyleNew.TextAlign = TextAlignEnum.CenterCenter
                    ' Header row 2 shows the capacity rank of the column.
                    range.Data = colVal
                    end_ += 1
                Next
                Dim mergeRange = Me._grid.GetCellRange(Rowkey.Head1, first, Rowkey.Head1, end_ - 1)
                Dim text = ""
                Select Case de.Key
                    Case GlobalModule.LCType.SiteSplit
                        text = Me.getString("D0081F0036")
                    Case GlobalModule.LCType.GroupSplit
                        text = Me.getString("D0081F0037")
                    Case GlobalModule.LCType.ZoneSplit
                        text = Me.getString("D0081F0038")
                    Case GlobalModule.LCType.distributedSplit
                        text = Me.getString("D0081F0039")
                End Select
                mergeRange.Data = text
                mergeRange.StyleNew.TextAlign = TextAlignEnum.CenterCenter
                Me._grid.MergedRanges.Add(mergeRange)
            End If
        Next
        '固定行のみにする
        Me._grid.Rows.Count = Me._grid.Rows.Fixed

        Dim rowAddIndex = Me._grid.Rows.Fixed
        For Each kv In Me._rowList
            Dim rowFirst As Integer = Me._grid.Rows.Count
            Dim rowCount As Integer = rowFirst
            Dim rowSys = Me._sysDivs(kv.Key)
            Dim sType = Me._ts.UnitType
            ' Outside LC mode each row group starts with a 20-pixel, non-editable title row. Its
            ' merged cell runs from the name column to the last column and shows the division
            ' name, in a different colour and with the cool-only suffix for cool-only units.
            If Not _isLC Then
                sType = kv.Key \ racOffset
                Me._grid.Rows.Count += 1
                Dim mergeRange = Me._grid.GetCellRange(rowFirst, Colkey.DivName, rowFirst, Me._grid.Cols.Count - 1)
                If sType = UnitTypeKeys.CoolOnly Then
                    mergeRange.Style = Me._racDivNameCool
                    mergeRange.Data = rowSys.DivisionName + Me._coolOnlyStr
                Else
                    mergeRange.Style = Me._racDivName
                    mergeRange.Data = rowSys.DivisionName
                End If
                Me._grid.MergedRanges.Add(mergeRange)
                Me._grid.Rows(rowFirst).Height = 20
                Me._grid.Rows(rowFirst).AllowEditing = False
                rowFirst += 1
                ' The counter restarts at 0 after the title row, so the first unit row of each
                ' group is white. In LC mode the counter starts at the grid's row count instead.
                rowCount = 0
            End If

            For Each idu In kv.Value
                Me._grid.Rows.Count += 1
                Me._grid.Rows(rowFirst).Height = RowHeight
                ' Even counter values use the white styles and odd ones the cyan styles.
                Dim flg As Boolean = (rowCount Mod 2 = 0)
                Dim range = Me._grid.GetCellRange(rowFirst, Colkey.DivName)
                range.Style = If(flg, Me._objWhite, Me._objCyan)
                range.Data = idu.TypeName
                range = Me._grid.GetCellRange(rowFirst, Colkey.Image)
                range.Style = If(flg, Me._imgwhite, Me._imgCyan)
                Dim img = Me._document.ImageManager.GetImage(idu.ImageName)
                range.Image = img
                For Each de In Me._colList

                    For Each colVal In de.Value
                        Dim c = Me.GetColIndex(de.Key, colVal)
                        range = Me._grid.GetCellRange(rowFirst, c)
                        ' A matching factor makes the cell a checkbox with the detail in UserData.
                        ' gridCheck later reads the selection from UserData.
                        Dim detail = _rowFactors.GetDetail(rowSys, idu, de.Key, colVal, sType)
                        If detail Is Nothing Then
                            range.Style = If(flg, Me._objWhite, Me._objCyan)
                        Else
                            range.Style = If(flg, Me._chkWhite, Me._chkCyan)
                            range.UserData = detail
                        End If
                    Next
                Next
                rowFirst += 1
                rowCount += 1
            Next
        Next
        ' Locks the name and image columns, so only rank cells can be edited.
        If Me._grid.Cols.Count > Colkey.Image Then
            Me._grid.Cols(Colkey.DivName).AllowEditing = False
            Me._grid.Cols(Colkey.Image).AllowEditing = False
        End If

        If Me._selectDetail Is Nothing Then
            Me._ouModelLabel.Text = "- none -"
            Me._iuModelLabel.Text = "- none -"
            Me._grid.Redraw = True
        ElseIf (String.IsNullOrEmpty(Me._selectDetail.FilterSeries) OrElse Me._seriesCombo.Items.Contains(Me._selectDetail.FilterSeries)) AndAlso (String.IsNullOrEmpty(Me._selectDetail.FilterRegion) OrElse Me._regionCombo.Items.Contains(Me._selectDetail.FilterRegion)) Then
            If Not String.IsNullOrEmpty(Me._selectDetail.FilterSeries) Then
                Me._seriesCombo.SelectedItem = Me._selectDetail.FilterSeries
            End If
            If Not String.IsNullOrEmpty(Me._selectDetail.FilterRegion) Then
                Me._regionCombo.SelectedItem = Me._selectDetail.FilterRegion
            End If
            Me.GridSort()
        Else
            Me._selectDetail = Nothing
            Me._ouModelLabel.Text = "- none -"
            Me._iuModelLabel.Text = "- none -"
            Me._grid.Redraw = True
        End If
        '選択された組み合わせを削除もしくは変えた場合は、Changeモード
        Me._okButton.Enabled = (Me._selectDetail IsNot Nothing)
    End Sub

    ''' <summary>
    ''' Maps a split type and rank to a grid column: the counts of the split types laid out before
    ''' it plus the rank's position in its own list. Example: if SiteSplit has 3 ranks and
    ''' GroupSplit ranks are 2 and 4, then GroupSplit rank 4 gives 3 + 3 + 1 = 7. This matches the
    ''' column layout only while _colList iterates in this same split-type order.
    ''' </summary>
    Private Function GetColIndex(split As GlobalModule.LCType, rank As Integer) As Integer
        Dim res = Colkey.DataFirst
        Select Case split
            Case GlobalModule.LCType.SiteSplit
                res += Me._colList(GlobalModule.LCType.SiteSplit).IndexOf(rank)
            Case GlobalModule.LCType.GroupSplit
                res += Me._colList(GlobalModule.LCType.SiteSplit).Count
                res += Me._colList(GlobalModule.LCType.GroupSplit).IndexOf(rank)
            Case GlobalModule.LCType.ZoneSplit
                res += Me._colList(GlobalModule.LCType.SiteSplit).Count
                res += Me._colList(GlobalModule.LCType.GroupSplit).Count
                res += Me._colList(GlobalModule.LCType.ZoneSplit).IndexOf(rank)
            Case GlobalModule.LCType.distributedSplit
                res += Me._colList(GlobalModule.LCType.SiteSplit).Count
                res += Me._colList(GlobalModule.LCType.GroupSplit).Count
                res += Me._colList(GlobalModule.LCType.ZoneSplit).Count
                res += Me._colList(GlobalModule.LCType.distributedSplit).IndexOf(rank)
        End Select
        Return res
    End Function

    ''' <summary>
    ''' Cancels editing of every styled cell whose style is not a checkbox style, so names, images,
    ''' title rows and empty combination cells cannot be changed.
    ''' </summary>
    Private Sub EditCancel(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _grid.BeforeEdit
        Dim range = Me._grid.GetCellRange(e.Row, e.Col)
        If range.Style IsNot Nothing AndAlso range.Style.DataType IsNot GetType(Boolean) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps at most one combination checked. Checking a cell selects its detail, updates the model
    ''' labels and unchecks every other cell that holds a detail; unchecking clears the selection.
    ''' </summary>
    Private Sub gridCheck(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _grid.CellChecked
        Dim row = e.Row
        Dim col = e.Col
        Select Case Me._grid.GetCellCheck(row, col)
            Case CheckEnum.Checked
                Dim range = Me._grid.GetCellRange(row, col)
                If range.UserData IsNot Nothing Then
                    Me._selectDetail = TryCast(range.UserData, FixedLC_Detail)
                    If Me._selectDetail IsNot Nothing Then
                        Me._ouModelLabel.Text = Me._selectDetail.OutdoorUnit.ModelName(Me._ts.AntiCorrosion)
                        If Me._selectDetail.OutdoorUnit.TypeEnum = UnitTypeKeys.CoolOnly Then
                            Me._ouModelLabel.Text &= Me._coolOnlyStr
                        End If
                        Me._iuModelLabel.Text = Me._selectDetail.IndoorUnit.ModelName
                    End If
                    ' The loops start at 2 and 3, the values of Rowkey.DataFirst and
                    ' Colkey.DataFirst. Title rows hold no UserData, so they are skipped.
                    For r = 2 To Me._grid.Rows.Count - 1
                        For c = 3 To Me._grid.Cols.Count - 1
                            If r = row AndAlso c = col Then
                                Continue For
                            End If
                            If Me._grid.GetUserData(r, c) IsNot Nothing Then
                                Me._grid.SetCellCheck(r, c, CheckEnum.Unchecked)
                            End If
                        Next
                    Next
                End If
            Case CheckEnum.Unchecked
                Me._selectDetail = Nothing
                Me._ouModelLabel.Text = Me._noneStr
                Me._iuModelLabel.Text = Me._noneStr
        End Select
        Me._okButton.Enabled = (Me._selectDetail IsNot Nothing)

        Dim b As Boolean = True

        ' In DD mode, the length inputs stay open only when the new selection has a different
        ' split type from the original. If nothing is selected, or the split type is the same, the
        ' lengths are disabled and set to 0, and SaveData keeps the stored lengths.
        If _callDD Then
            '呼び出された時の内容と違うものが選択されていれば、変更フラグON
            If _selectDetail Is Nothing Then
                b = False
            Else
                b = Not (_callDetail.SplitType = _selectDetail.SplitType)
            End If
        End If
        _lengthGroup.Enabled = b

        If b Then
            LengthFactorControl()
        Else
            _autoFarthestNumericUpDown.Value = 0
            _manualMainNumericUpDown.Value = 0
            _manualBranchingNumericUpDown.Value = 0
            _manualIndoorunitNumericUpDown.Value = 0
        End If
    End Sub

    ''' <summary>
    ''' Both combos trigger a full rebuild, except during setup while _loading is True.
    ''' </summary>
    Private Sub _seriesCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _seriesCombo.SelectedIndexChanged
        If Me._loading Then
            Exit Sub
        End If
        Me.GridSort()
    End Sub

    Private Sub _regionCombo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles _regionCombo.SelectedIndexChanged
        If Me._loading Then
            Exit Sub
        End If
        Me.GridSort()
    End Sub

    ''' <summary>
    ''' Rebuilds _rowFactors with the same filters as getDataDic, plus the selected region and
    ''' series; the "all" entry disables that filter. _rowList is not rebuilt, so rows keep their
    ''' layout and only the checkable cells change.
    ''' </summary>
    Private Sub RefreshLowFactors()
        Me._rowFactors.Clear()

        For Each s In [FixedDatas].LC_Details
            If s.HideFlag Then
                Continue For
            End If

            If Me._regionCombo.SelectedItem IsNot Nothing Then
                Dim region As String = Me._regionCombo.SelectedItem.ToString
                If region <> Me._allItem AndAlso s.FilterRegion <> region Then
                    Continue For
                End If
            End If
            If Me._seriesCombo.SelectedItem IsNot Nothing Then
                Dim series As String = Me._seriesCombo.SelectedItem.ToString
                If series <> Me._allItem AndAlso s.FilterSeries <> series Then
                    Continue For
                End If
            End If

            'need LC分け
            If _isLC AndAlso Me._div IsNot Nothing AndAlso s.DivisionKey <> Me._div.Key Then
                Continue For
            End If

            Dim rowDivision As FixedSystemDivision = Nothing
            If [FixedDatas].SystemDivisions.Contains(s.DivisionKey) Then
                rowDivision = [FixedDatas].SystemDivisions(s.DivisionKey)
            End If
            '空調システムdivisionが存在し、非表示の場合は無視
            If rowDivision Is Nothing OrElse rowDivision.HideFlag Then
                'しない
                Continue For
            End If

            '集中、変十共にRACのとき↓
            If _isLC Then
                If rowDivision.SystemModelKey <> SystemModels.RAC Then
                    Continue For
                End If
                '冷媒の種類を表示
                If rowDivision.RefrigerantType <> Me._ts.RefrigerantTypeROM Then
                    Continue For
                End If
            Else
                '変十ではGHP
                If rowDivision.SystemModelKey <> SystemModels.GHP OrElse rowDivision.RefrigerantType <> _ts.SelectRefrigerantType Then
                    Continue For
                End If
            End If

            Dim rowOduObj As FixedOutdoorUnit = s.OutdoorUnit
            Dim rowIduObj As FixedIndoorUnit = s.IndoorUnit
            Dim rowIduDivision As FixedIndoorUnitDivision = [FixedDatas].IndoorUnitDivisions(rowIduObj.DivisionKey)
            Dim sType As UnitTypeKeys = Me._ts.UnitType

            '非表示指定の室内機、室外機が含まれていれば表示しない
            If rowOduObj.HideFlag OrElse rowIduObj.HideFlag OrElse rowIduDivision.HideFlag Then
                Continue For
            End If

            If _isLC Then
                '製品区(空調機種)指定がある場合、抽出指定されたもの以外は表示しない
                If rowOduObj.TypeEnum <> sType Then
                    Continue For
                End If
            End If

            '防錆品の指定があれば、そうでないものは表示を外す
            If Me._ts.AntiCorrosion AndAlso Not rowOduObj.IsAntiCorrosion Then
                Continue For
            End If

            '伝送レートの対象に室内機、室外機含まれているか？
            '伝送レートの対象にサイクル、位相指定の室内機、室外機含まれているか？
            If Not rowOduObj.RegionKeys.Contains(Me._reg) OrElse Not rowIduObj.RegionKeys.Contains(Me._reg) OrElse Not rowOduObj.Cycle.Contains(Me._cyc) OrElse Not rowIduObj.Cycle.Contains(Me._cyc) OrElse rowOduObj.Phase <> Me._ts.PhazeType Then
                Continue For
            End If

            ' Same choice of sType as in getDataDic, so the factor keys match the row keys that
            ' GridSort decodes.
            If Not Me._isLC Then
                sType = CType(s.OutdoorUnit.TypeEnum, UnitTypeKeys)
            End If
            Dim rank As Integer = s.CapacityRank
            If _rowFactors.Containts(rowDivision, rowIduDivision, s.SplitType, rank, sType) = False Then
                Dim fact As New RowFactor
                fact.SysDiv = rowDivision
                fact.IuDiv = rowIduDivision
                fact.Split = s.SplitType
                fact.Rank = rank
                fact.Detail = s
                _rowFactors.add(fact)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Redraws the data rows from _rowList using the refreshed factors. It checks the cell whose
    ''' detail equals _selectDetail and selects it in the grid. If that detail is no longer shown,
    ''' the selection is cleared and OK is disabled.
    ''' </summary>
    Private Sub GridSort()
        Me._grid.Redraw = False

        '各フィルター条件を満たす組合せ（行ファクター）を作り直す
        Me.RefreshLowFactors()
        'minimum rowcount is fixed.
        Me._grid.Rows.Count = Me._grid.Rows.Fixed
        Dim rowAddIndex = Me._grid.Rows.Fixed
        ' Holds the cell of the kept selection. hasRange records whether such a cell was found
        ' during the loops below.
        Dim range As New CellRange
        Dim hasRange As Boolean = False

        For Each kv In Me._rowList
            Dim rowFirst As Integer = Me._grid.Rows.Count
            Dim rowCount As Integer = rowFirst

            Dim rowSys = Me._sysDivs(kv.Key)
            Dim sType = Me._ts.UnitType
            If Not Me._isLC Then
                sType = kv.Key \ racOffset
                Me._grid.Rows.Count += 1
                Dim mergeRange = Me._grid.GetCellRange(rowFirst, Colkey.DivName, rowFirst, Me._grid.Cols.Count - 1)
                If sType = UnitTypeKeys.CoolOnly Then
                    mergeRange.Style = Me._racDivNameCool
                    mergeRange.Data = rowSys.DivisionName + Me._coolOnlyStr
                Else
                    mergeRange.Style = Me._racDivName
                    mergeRange.Data = rowSys.DivisionName
                End If

                Me._grid.MergedRanges.Add(mergeRange)
                Me._grid.Rows(rowFirst).Height = 20
                Me._grid.Rows(rowFirst).AllowEditing = False
                rowFirst += 1
                rowCount = 0
            End If

            For Each idu In kv.Value
                Me._grid.Rows.Count += 1
                Me._grid.Rows(rowFirst).Height = RowHeight
                Dim flg As Boolean = (rowCount Mod 2 = 0)
                Dim cr = Me._grid.GetCellRange(rowFirst, Colkey.DivName)
                cr.Style = If(flg, Me._objWhite, Me._objCyan)
                cr.Data = idu.TypeName
                cr = Me._grid.GetCellRange(rowFirst, Colkey.Image)
                cr.Style = If(flg, Me._imgwhite, Me._imgCyan)
                Dim img = Me._document.ImageManager.GetImage(idu.ImageName)
                cr.Image = img
                For Each de In Me._colList
                    For Each colVal In de.Value

                        Dim c = Me.GetColIndex(de.Key, colVal)
                        cr = Me._grid.GetCellRange(rowFirst, c)

                        Dim detail = _rowFactors.GetDetail(rowSys, idu, de.Key, colVal, sType)
                        If detail Is Nothing Then
                            cr.Style = If(flg, Me._objWhite, Me._objCyan)
                            If Me._selectDetail IsNot Nothing AndAlso Me._selectDetail.Equals(detail) Then
                                Me._selectDetail = Nothing
                            End If
                        Else
                            cr.Style = If(flg, Me._chkWhite, Me._chkCyan)
                            cr.UserData = detail
                            ' Equals compares each shown detail with the kept selection. A match
                            ' checks that cell and refreshes both model labels.
                            If Me._selectDetail IsNot Nothing AndAlso detail.Equals(Me._selectDetail) Then
                                Me._grid.SetCellCheck(rowFirst, c, CheckEnum.Checked)
                                Me._ouModelLabel.Text = Me._selectDetail.OutdoorUnit.ModelName(Me._ts.AntiCorrosion)
                                If Me._selectDetail.OutdoorUnit.TypeEnum = UnitTypeKeys.CoolOnly Then
                                    Me._ouModelLabel.Text &= Me._coolOnlyStr
                                End If
                                Me._iuModelLabel.Text = Me._selectDetail.IndoorUnit.ModelName
                                'selectedは1つに決まっている
                                range = cr
                                hasRange = True
                            End If
                        End If
                    Next
                Next
                rowFirst += 1
                rowCount += 1
            Next
        Next
        If Me._grid.Cols.Count > Colkey.Image Then
            Me._grid.Cols(Colkey.DivName).AllowEditing = False
            Me._grid.Cols(Colkey.Image).AllowEditing = False
        End If

        If hasRange Then
            Me._grid.Select(range, True)
        Else
            Me._selectDetail = Nothing
            Me._ouModelLabel.Text = "- none -"
            Me._iuModelLabel.Text = "- none -"
        End If
        Me._okButton.Enabled = (Me._selectDetail IsNot Nothing)
        Me._grid.Redraw = True
    End Sub
    ''' <summary>
    ''' Sets which length inputs are active. In LC mode, Auto allows only the farthest length, and
    ''' Manual allows the main length, plus branching only for distributedSplit, plus indoor-unit
    ''' connection for any split type except SiteSplit. Each disabled input is set to 0. Outside LC
    ''' mode, only the first call (inithial True) does anything: it forces Manual with only the main
    ''' length.
    ''' </summary>
    Private Sub LengthFactorControl(Optional inithial As Boolean = False)
        If _isLC Then
            If Me._pipeLengthAutoRadioButton.Checked Then
                Me._autoFarthestLabel.Enabled = True
                Me._autoFarthestNumericUpDown.Enabled = True
                Me._manualMainLabel.Enabled = False
                Me._manualMainNumericUpDown.Enabled = False
                Me._manualMainNumericUpDown.Value = 0
                Me._manualBranchingLabel.Enabled = False
                Me._manualBranchingNumericUpDown.Enabled = False
                Me._manualBranchingNumericUpDown.Value = 0
                Me._manualIndoorunitLabel.Enabled = False
                Me._manualIndoorunitNumericUpDown.Enabled = False
                Me._manualIndoorunitNumericUpDown.Value = 0
            Else
                Me._autoFarthestLabel.Enabled = False
                Me._autoFarthestNumericUpDown.Enabled = False
                Me._autoFarthestNumericUpDown.Value = 0

                Me._manualMainLabel.Enabled = True
                Me._manualMainNumericUpDown.Enabled = True
                Dim b As Boolean = (_selectDetail IsNot Nothing AndAlso _selectDetail.SplitType = GlobalModule.LCType.distributedSplit)
                Me._manualBranchingLabel.Enabled = b
                Me._manualBranchingNumericUpDown.Enabled = b
                If Not b Then
                    Me._manualBranchingNumericUpDown.Value = 0
                End If
                b = (_selectDetail IsNot Nothing AndAlso _selectDetail.SplitType <> GlobalModule.LCType.SiteSplit)
                Me._manualIndoorunitLabel.Enabled = b
                Me._manualIndoorunitNumericUpDown.Enabled = b
                If Not b Then
                    Me._manualIndoorunitNumericUpDown.Value = 0
                End If
            End If
        ElseIf inithial Then
            'オートは不許可
            Me._pipeLengthAutoRadioButton.Enabled = False
            Me._autoFarthestLabel.Enabled = False
            Me._autoFarthestNumericUpDown.Enabled = False

            'マニュアルだけ使う
            Me._pipeLengthManualRadioButton.Checked = True
            Me._manualMainLabel.Enabled = True
            Me._manualMainNumericUpDown.Enabled = True   '導管長さ
            Me._manualBranchingLabel.Enabled = False
            Me._manualBranchingNumericUpDown.Enabled = False
            Me._manualIndoorunitLabel.Enabled = False
            Me._manualIndoorunitNumericUpDown.Enabled = False
        End If
    End Sub

    '========================================
    'Procedure Control Events -->
    Private Sub _pipeLengthAutoRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles _pipeLengthAutoRadioButton.CheckedChanged
        If _loading Then
            Exit Sub
        End If
        LengthFactorControl()
    End Sub

    Private Function ConfirmChanged() As Boolean
        ' Only a DD-mode call that ends with a different detail counts as a change. In every other
        ' case _changeState stays none and SaveData writes the lengths, unless a DD-mode call
        ' keeps the detail it was called with.
        If _callDD AndAlso _selectDetail IsNot Nothing AndAlso Not _selectDetail.Equals(_callDetail) Then
            ' Select Case True runs the first case that evaluates to True. A changed split type
            ' needs the user's confirmation, and answering No returns False so that OK leaves the
            ' dialog open. Any other difference is recorded as a change of unit combination only.
            Select Case True
                Case _selectDetail.SplitType <> _callDetail.SplitType
                    If MessageBox.Show(MyBase.getString("D0001M0145").Replace("system type", "split type"), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk) = Windows.Forms.DialogResult.Yes Then
                        _changeState = ChangeStates.SplitChange
                    Else
                        Return False
                    End If
                    'ファクターおよび4種類の長さ値が同一で、Detailが違う場合は、室内機室外機の組合せが違うので次の処理に進む
                Case Else
                    _changeState = ChangeStates.UnitCombiChange
            End Select
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the selected detail into the system. On a split type change, existing shapes and
    ''' units are removed first. Then the division, the outdoor unit master and the indoor units are
    ''' set, and the lengths are written unless they should stay as they were. Nothing happens when
    ''' no detail is selected.
    ''' </summary>
    Private Sub SaveData()
        If _selectDetail IsNot Nothing Then
            '集中タイプが変わった場合
            If _changeState = ChangeStates.SplitChange Then
                '既に室外機の選択を行っていた場合
                If _ts.OutdoorUnits.Typical.Shape IsNot Nothing Then
                    'メンバーグループ設定リセット
                    For Each groupName In (From idu In _ts.IndoorUnits Where Not idu.isDummy Group idu By grpKey = idu.GroupName Into Group).Select(Function(grp) grp.Group.First.GroupName)
                        _document.IndoorUnitGroups.ResetGroupControl(groupName)
                    Next
                    Dim objOdu = _ts.OutdoorUnits.Typical.Shape.Pin
                    Dim odu As OutdoorUnit
                    For Each odu In _ts.OutdoorUnits
                        RemoveOduShape(_ts, odu)
                        odu.Options.Clear()
                    Next
                    _ts.OutdoorUnits.Clear()
                End If
                RemoveIduShapes(_ts)
                _ts.IndoorUnits.Clear()
            End If
            With _ts
                .SystemDivision = [FixedDatas].SystemDivisions(_selectDetail.DivisionKey)
                Dim odu As FixedOutdoorUnit = _selectDetail.OutdoorUnit
                Dim idu As FixedIndoorUnit = _selectDetail.IndoorUnit
                Dim isysDiv As FixedSystemDivision = [FixedDatas].SystemDivisions(_selectDetail.DivisionKey)
                .SetOutdoorUnit = Nothing
                '3タイプの室外機対応に戻す=>現状オプションがないと各タイプ共通で1つの室外機であるため、空白状態で構わない。
                Dim targetOdu As OutdoorUnit = Nothing

                ' Reuses the typical outdoor unit if there is one, otherwise adds one, and clears
                ' its option boards and options before setting the new master.
                If .OutdoorUnits.Any Then
                    targetOdu = .OutdoorUnits.Typical
                Else
                    targetOdu = .OutdoorUnits.Add
                End If
                targetOdu.OptionBords.Clear()
                targetOdu.Options.Clear()
                targetOdu.Master = odu
                targetOdu.MasterDivision = isysDiv

                'IDU.Addにより一応リセットした上で記憶
                For ri = 0 To _selectDetail.SplitType - 1
                    Dim targetIdu As IndoorUnit = Nothing
                    If .IndoorUnits.Count > ri Then
                        targetIdu = .IndoorUnits.ItemAt(ri)
                    Else
                        targetIdu = .IndoorUnits.Add
                    End If
                    targetIdu.RemoteControllers.Clear()
                    targetIdu.Accessories.Clear()
                    targetIdu.MasterDivision = idu.Division
                    targetIdu.Master(False) = idu
                    targetIdu.CeilingPanel = TryCast(idu.DefaultPanel, FixedIndoorUnit_Option)
                Next
                .LcType = _selectDetail.SplitType
                ' Outside LC mode the unit type comes from the chosen outdoor unit, because the
                ' grid offers every type there.
                If Not _isLC Then
                    .UnitType = odu.TypeEnum
                End If

                '長さの基準値設定はダイアログ内で設定済みの場合と、別タイミングで設定されている場合の2パターンがある。
                '組合せのみ変更された場合は、既に登録済みの長さは変更しない。
                If _changeState <> ChangeStates.UnitCombiChange AndAlso Not (_callDD AndAlso _selectDetail.Equals(_callDetail)) Then
                    .AutomaticFarthestPipeLength = Me._autoFarthestNumericUpDown.Value
                    .ManualMainPipeLength = Me._manualMainNumericUpDown.Value
                    .ManualBranchngPipeLength = Me._manualBranchingNumericUpDown.Value
                    .ManualIndoorUnitConnectPipeLength = Me._manualIndoorunitNumericUpDown.Value
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Abort tells the caller to return to the previous step. This button is visible only when no
    ''' detail was passed in.
    ''' </summary>
    Private Sub _backButton_Click(sender As Object, e As EventArgs) Handles _backButton.Click
        DialogResult = DialogResult.Abort
        Close()
    End Sub
    ''' <summary>
    ''' Setting DialogResult, without calling Close, ends a dialog that is shown modally. If
    ''' ConfirmChanged returns False, the dialog stays open with nothing saved.
    ''' </summary>
    Private Sub _okButton_click(sender As Object, e As EventArgs) Handles _okButton.Click
        If ConfirmChanged() = False Then
            Exit Sub
        End If
        SaveData()
        DialogResult = DialogResult.OK
    End Sub
    Private Sub _closeButton_Click(sender As Object, e As EventArgs) Handles _closeButton.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
    '<-- Procedure Control Events
    '========================================


    '========================================
    'Procedure Deleting Comments -->
    Private Sub RemoveComments(activeTS As TubingSystem, comments As List(Of Comment))
        ' Returns when there is no system, no page, or no comments to remove.
        If activeTS Is Nothing OrElse activeTS.SdoPage Is Nothing OrElse comments Is Nothing OrElse Not comments.Any Then
            Exit Sub
        End If
        Dim page = activeTS.SdoPage
        If page IsNot Nothing Then
            For Each cmnt In comments
                If cmnt.Shape IsNot Nothing Then
                    ' The lead line reference is cleared only when its removal reports success.
                    ' The text and image shapes are removed without checking the result.
                    If SafelyRemoveShape(page.Shapes, cmnt.LeadLine) Then
                        cmnt.LeadLine = Nothing
                    End If
                    SafelyRemoveShape(page.Shapes, cmnt.Shape)
                    SafelyRemoveShape(page.Shapes, cmnt.ImageShape)
                End If
                ' The comment is taken off the system's list whether or not it had a shape.
                activeTS.Comments.Remove(cmnt)
            Next
        End If
    End Sub

    Private Sub RemoveOduShape(activeTS As TubingSystem, odu As OutdoorUnit)
        If activeTS Is Nothing OrElse odu Is Nothing Then
            Exit Sub
        End If
        Dim page = activeTS.SdoPage
        If page Is Nothing Then
            Exit Sub
        End If
        'この段階でコメントを削除
        Dim cmntsOdu As New List(Of Comment)
        ' The owned comments are copied into a separate list first, because RemoveComments removes
        ' items from activeTS.Comments, and enumerating the query over that list while removing
        ' from it would fail.
        cmntsOdu.AddRange(activeTS.Comments.Where(Function(cmnt) cmnt.OwnerObject IsNot Nothing AndAlso cmnt.OwnerObject.Equals(odu)))
        RemoveComments(activeTS, cmntsOdu)
        SafelyRemoveShape(page.Shapes, odu.Shape)
    End Sub

    Private Sub RemoveIduShape(activeTS As TubingSystem, idu As IndoorUnit)
        If idu Is Nothing OrElse activeTS Is Nothing Then
            Exit Sub
        End If
        Dim page = activeTS.SdoPage
        If page Is Nothing Then
            Exit Sub
        End If
        'この段階でコメントを削除
        Dim cmntsIdu As New List(Of Comment)
        cmntsIdu.AddRange(activeTS.Comments.Where(Function(cmnt) cmnt.OwnerObject IsNot Nothing AndAlso cmnt.OwnerObject.Equals(idu)))
        RemoveComments(activeTS, cmntsIdu)
        SafelyRemoveShape(page.Shapes, idu.Shape)
    End Sub

    ''' <summary>
    ''' Removes the shapes and owned comments of every indoor unit that has a shape. The units
    ''' themselves stay in the list; SaveData clears the list afterwards.
    ''' </summary>
    Private Sub RemoveIduShapes(activeTS As TubingSystem)
        For Each rowIdu In (From iu In activeTS.IndoorUnits Where iu.Shape IsNot Nothing)
            RemoveIduShape(activeTS, rowIdu)
        Next
    End Sub

    '<-- Procedure Deleting Comments
    '========================================
End Class
