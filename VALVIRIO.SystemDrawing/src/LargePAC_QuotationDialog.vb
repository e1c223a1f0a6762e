' Shows a grid for choosing one large-capacity PAC set for the document's active system, then
' writes that choice back to the system. The columns are outdoor-unit count and equivalent
' horsepower, and the rows are indoor-unit divisions. The constructor reads the current selection
' and main pipe length, GetLists groups the fixed set data, and initGrid builds the header and
' checkbox cells from those groups. Checking a cell makes it the only checked cell and enables OK.
' OK calls SaveData, which records a ChangeState and stores the set and pipe length; Back and
' Cancel close without storing.
Imports System.Windows.Forms
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.Extension.ExtensionMethods
Partial Public Class LargePAC_QuotationDialog
    Inherits DialogBase

    ''' <summary>
    ''' Header rows: row 0 shows the outdoor-unit count and row 1 the horsepower; MinRow is where
    ''' the check-clearing scan begins.
    ''' </summary>
    Private Enum RowKey
        OuCount = 0
        HP = 1

        MinRow = 2
    End Enum

    ''' <summary>
    ''' Column 0 holds the division image and column 1 its type name; capacity columns begin at
    ''' MinCol.
    ''' </summary>
    Private Enum ColKey
        Image = 0
        IuType = 1

        MinCol = 2
    End Enum

    ''' <summary>
    ''' Reported to the caller through ChangeState after OK, describing how the new set differs from
    ''' the previous one.
    ''' </summary>
    Public Enum ChangeStates
        none
        IuChange
        SetChange
    End Enum

    ''' <summary>
    ''' Keyed by outdoor count, so SortedList keeps the groups ascending; each value holds distinct
    ''' capacity codes, and the flattened order gives the capacity columns left to right.
    ''' </summary>
    Private _colList As SortedList(Of Integer, List(Of Decimal))
    ''' <summary>
    ''' One entry per indoor-unit division, which becomes one grid row; each list holds the sets
    ''' offered for that division.
    ''' </summary>
    Private _setList As Dictionary(Of FixedIndoorUnitDivision, List(Of FixedLargePACDetail))
    Private _activeSystem As TubingSystem = Nothing
    Private _sysDivKey As Integer = 0
    Private _colCount As Integer = 0

    Private _selectSet As FixedLargePACDetail = Nothing
    ''' <summary>
    ''' Updated only when the numeric control raises Validated.
    ''' </summary>
    Private _pipeLength As Decimal = 0

    Private _changeState As ChangeStates = ChangeStates.none

    Private _lengthNum As TextTools.NumericUpDownNoBeep = Nothing

    Public ReadOnly Property SelectSet As FixedLargePACDetail
        Get
            Return _selectSet
        End Get
    End Property

    Public ReadOnly Property ChangeState As ChangeStates
        Get
            Return _changeState
        End Get
    End Property

    ''' <summary>
    ''' isCallToolBox hides the Back button and pipe-length input; it does not change how the grid
    ''' is built.
    ''' </summary>
    Public Sub New(root As Root, doc As Document, Optional isCallToolBox As Boolean = False)
        MyBase.New(root, False)
        InitializeComponent()

        _root = root
        _document = doc
        Me.Text = "大容量PAC選択"
        _modelLabel.Text = getString("D0050F0032") & " : "
        _LengthLabel.Text = getString("D0020F0067")
        _backButton.Text = getString("D0029F0012")
        _cancelButton.Text = getString("D0004F0003")

        ' The designer's numeric control is swapped for NumericUpDownNoBeep at the same size and
        ' position; the old one is removed and disposed so the panel holds only one. The range is
        ' 0 to 999 with two decimals.
        _lengthNum = New TextTools.NumericUpDownNoBeep

        _lengthNum.Size = _lengthNumeric.Size
        _lengthNum.Location = _lengthNumeric.Location
        _lengthNum.Increment = 1
        _lengthNum.TextAlign = HorizontalAlignment.Right
        _lengthNum.DecimalPlaces = 2
        _lengthNum.Minimum = 0
        _lengthNum.Maximum = 999
        _bottomPanel.Controls.Remove(_lengthNumeric)
        _lengthNumeric.Dispose()
        _lengthNumeric = Nothing
        _bottomPanel.Controls.Add(_lengthNum)
        AddHandler _lengthNum.Validated, AddressOf LengthInput

        ' Without a document or active system, the division key stays 0 and nothing is
        ' preselected.
        If _document IsNot Nothing AndAlso _document.ActiveSystem IsNot Nothing Then
            _activeSystem = _document.ActiveSystem
            _sysDivKey = _activeSystem.SystemDivisionKey
            _selectSet = _activeSystem.LargePACDetail
            _pipeLength = _activeSystem.ManualMainPipeLength
            TextTools.SetNumValue(_lengthNum, _pipeLength)
        End If

        _modelNameLabel.Text = ""
        ' OK starts disabled even when the current set is shown pre-checked; only a CellChecked
        ' event enables it.
        _okButton.Enabled = False
        _backButton.Visible = Not isCallToolBox
        _LengthLabel.Visible = Not isCallToolBox
        _lengthNum.Visible = Not isCallToolBox
        ' GetLists must run first because initGrid reads _colList and _setList.
        GetLists()
        initGrid()


    End Sub

    Private Sub GetLists()
        _colList = New SortedList(Of Integer, List(Of Decimal))
        _setList = New Dictionary(Of FixedIndoorUnitDivision, List(Of FixedLargePACDetail))

        _colCount = ColKey.MinCol

        For Each set1 In From dt In FixedDatas.LargePACDetails Where dt.SystemDivisonKey = _sysDivKey
            Dim ou = set1.OutdoorUnit
            Dim iu = set1.Indoorunit

            ' A set is kept only if the outdoor unit's type matches the system unit type, the
            ' indoor unit has a division, and neither unit is hidden.
            If CInt(_activeSystem.UnitType) = ou.TypeEnum AndAlso iu.Division IsNot Nothing AndAlso Not ou.HideFlag _
                AndAlso Not iu.HideFlag AndAlso Not iu.HideFlag Then '非表示品ではない場合に追加
                ' An empty cycle list counts as valid for every cycle; otherwise it must contain
                ' the document's cycle.
                If ou.Cycle.Any = False OrElse ou.Cycle.Contains(_document.Properties.Cycle) Then
                    If iu.Cycle.Any = False OrElse iu.Cycle.Contains(_document.Properties.Cycle) Then
                        Dim ooc = set1.OutdoorCount
                        ' Example: sets (2 units, 10), (2, 8), (3, 10) give {2: [10, 8], 3: [10]},
                        ' which the sort below turns into {2: [8, 10], 3: [10]}.
                        If Not _colList.ContainsKey(ooc) Then _colList.Add(ooc, New List(Of Decimal))
                        If Not _colList.Item(ooc).Contains(iu.CapacityCode) Then
                            _colList.Item(ooc).Add(iu.CapacityCode)
                            _colCount += 1
                        End If

                        If Not _setList.ContainsKey(iu.Division) Then _setList.Add(iu.Division, New List(Of FixedLargePACDetail))
                        If Not _setList.Item(iu.Division).Contains(set1) Then _setList.Item(iu.Division).Add(set1)

                    End If
                End If
            End If
        Next

        For Each lst In _colList.Values
            lst.Sort()
        Next


    End Sub

    Private Sub initGrid()
        ' Custom merging means only ranges added to MergedRanges are merged.
        _grid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        _grid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        _grid.FocusRect = C1.Win.C1FlexGrid.FocusRectEnum.None
        _grid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        _grid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None

        _grid.Redraw = False

        _grid.Styles.Clear()
        ' Cells that carry a set get the Boolean style so they draw as checkboxes; other data
        ' cells get the blank string style.
        Dim chk = _grid.Styles.Add("Chk1")
        chk.DataType = GetType(Boolean)
        chk.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.CenterCenter

        Dim brank = _grid.Styles.Add("Brank1")
        brank.DataType = GetType(String)
        brank.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

        _grid.Rows.Count = _grid.Rows.Fixed
        _grid.Cols.Count = ColKey.MinCol

        ' The image column's header spans both header rows.
        Dim rng = _grid.GetCellRange(RowKey.OuCount, ColKey.Image, RowKey.HP, ColKey.Image)
        _grid.MergedRanges.Add(rng)
        _grid.Cols(ColKey.Image).Width = 80
        _grid.Cols(ColKey.IuType).Width = 100

        rng = _grid.GetCellRange(RowKey.OuCount, ColKey.IuType)

        rng.Data = "室外機"
        rng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
        rng = _grid.GetCellRange(RowKey.HP, ColKey.IuType)
        rng.Data = "相当馬力"
        rng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

        Dim startC As Integer = ColKey.MinCol
        ' Each outdoor count gets one column per capacity code. The HP header cell stores {count,
        ' capacity} as UserData for matching rows later, and the count header is merged across the
        ' group. With {2: [8, 10], 3: [10]}, columns 2–3 fall under "2台" and column 4 under "3台".
        For Each set1 In _colList
            Dim ed = startC

            For Each hp In set1.Value

                _grid.Cols.Count += 1
                rng = _grid.GetCellRange(RowKey.HP, ed)
                rng.Data = hp.ToString() & "HP"
                rng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
                rng.UserData = New Decimal() {set1.Key, hp}
                ed += 1
            Next
            rng = _grid.GetCellRange(RowKey.OuCount, startC, RowKey.OuCount, ed - 1)
            rng.Data = set1.Key.ToString() & "台"
            rng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            _grid.MergedRanges.Add(rng)
            startC = ed
        Next

        ' The width left after the two fixed columns (80 + 100) is shared evenly; Math.Max avoids
        ' dividing by zero when no capacity columns exist. For example, width 780 with three
        ' columns gives 200 each. Row heights reuse this value, so data cells are square.
        Dim outWidth As Integer = CInt((_grid.Width - 180) / Math.Max(1, _grid.Cols.Count - ColKey.MinCol))
        For i = ColKey.MinCol To _grid.Cols.Count - 1
            _grid.Cols(i).Width = outWidth
        Next

        ' Rows follow the division's Order value.
        For Each set1 In From dt In _setList Order By dt.Key.Order

            Dim rowIndex = _grid.Rows.Count
            _grid.Rows.Count += 1
            _grid.Rows(rowIndex).Height = outWidth

            rng = _grid.GetCellRange(rowIndex, ColKey.Image)
            rng.Image = _document.ImageManager.GetImage(set1.Key.ImageName)
            rng.StyleNew.ImageAlign = C1.Win.C1FlexGrid.ImageAlignEnum.Scale

            rng = _grid.GetCellRange(rowIndex, ColKey.IuType)
            rng.Data = set1.Key.TypeName.Replace(" ", vbCrLf)
            rng.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            rng.StyleNew.WordWrap = True

            ' Each cell starts blank. It becomes a checkbox holding the set as UserData when a set
            ' in this division matches the column's outdoor count and capacity; the first match
            ' wins. A match equal to the current selection is pre-checked and its model name
            ' shown.
            For c = ColKey.MinCol To _grid.Cols.Count - 1
                Dim dat() As Decimal = TryCast(_grid.GetUserData(RowKey.HP, c), Decimal())
                rng = _grid.GetCellRange(rowIndex, c)
                rng.Style = brank

                If dat IsNot Nothing AndAlso dat.Length = 2 Then
                    For Each fixedSet In set1.Value
                        If fixedSet.OutdoorCount = dat(0) AndAlso fixedSet.Indoorunit.CapacityCode = dat(1) Then

                            rng.Style = chk
                            rng.UserData = fixedSet
                            If _selectSet IsNot Nothing AndAlso fixedSet.Equals(_selectSet) Then
                                _grid.SetCellCheck(rowIndex, c, C1.Win.C1FlexGrid.CheckEnum.Checked)
                                _modelNameLabel.Text = fixedSet.PACModelName
                            End If
                            Exit For
                        End If
                    Next
                End If
            Next

            ' Alternates row background by row index parity.
            If rowIndex Mod 2 = 0 Then
                _grid.Rows(rowIndex).StyleNew.BackColor = Color.White
                _grid.Rows(rowIndex).StyleNew.Border.Color = Color.DarkGray
            Else
                _grid.Rows(rowIndex).StyleNew.BackColor = Color.LightCyan
                _grid.Rows(rowIndex).StyleNew.Border.Color = Color.DarkGray
            End If
        Next
        _grid.Redraw = True
    End Sub

    ''' <summary>
    ''' Compares the previous set with _selectSet. An equal Key gives none; the same SystemCount
    ''' with a different IndoorKey gives IuChange; a different SystemCount gives SetChange. With no
    ''' previous set the state stays none. The same SystemCount and IndoorKey but a different Key
    ''' leaves the state unchanged.
    ''' </summary>
    Private Sub SaveData()
        If _activeSystem IsNot Nothing Then

            If _activeSystem.LargePACDetail IsNot Nothing Then
                If _activeSystem.LargePACDetail.Key = _selectSet.Key Then
                    _changeState = ChangeStates.none

                ElseIf _activeSystem.LargePACDetail.SystemCount = _selectSet.SystemCount Then
                    If _activeSystem.LargePACDetail.IndoorKey <> _selectSet.IndoorKey Then
                        _changeState = ChangeStates.IuChange
                    End If
                Else
                    _changeState = ChangeStates.SetChange
                End If

            End If

            _activeSystem.LargePACDetail = _selectSet

            ' The pipe length is written only when its input is shown, so a toolbox-opened dialog
            ' leaves it unchanged.
            If _lengthNum.Visible = True Then
                _activeSystem.ManualMainPipeLength = _pipeLength
            End If
        End If

    End Sub

    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    Private Sub Back_Click(sender As Object, e As EventArgs) Handles _backButton.Click
        ' Abort lets the caller tell Back apart from Cancel.
        Me.DialogResult = DialogResult.Abort
        Me.Close()
    End Sub

    Private Sub OK_Click(sender As Object, e As EventArgs) Handles _okButton.Click
        SaveData()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles _cancelButton.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Me_Closing(sender As Object, e As EventArgs) Handles Me.FormClosing

    End Sub
    Private Sub LengthInput(sender As Object, e As EventArgs)
        _pipeLength = _lengthNum.Value
    End Sub

    Private Sub Gird_CellCheck(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _grid.CellChecked

        _grid.Redraw = False
        ' Checking a cell clears every other checked data cell, giving single selection. The
        ' chosen set is then read from the cell's UserData.
        If _grid.GetCellCheck(e.Row, e.Col) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
            For r = RowKey.MinRow To _grid.Rows.Count - 1
                For c = ColKey.MinCol To _grid.Cols.Count - 1
                    If r <> e.Row OrElse c <> e.Col Then
                        If _grid.GetCellCheck(r, c) = C1.Win.C1FlexGrid.CheckEnum.Checked Then
                            _grid.SetCellCheck(r, c, C1.Win.C1FlexGrid.CheckEnum.Unchecked)
                        End If
                    End If
                Next
            Next

            Dim obj = _grid.GetUserData(e.Row, e.Col)
            Dim setK = TryCast(obj, FixedLargePACDetail)

            If setK IsNot Nothing Then
                _selectSet = setK
                _modelNameLabel.Text = setK.PACModelName
                _okButton.Enabled = True
            End If
        Else
            _modelNameLabel.Text = ""
            _okButton.Enabled = False
        End If

        _grid.Redraw = True
    End Sub

    Private Sub Grid_CellClick(sender As Object, e As C1.Win.C1FlexGrid.RangeEventArgs) Handles _grid.BeforeRowColChange
        ' Cancels cursor moves into the image and type columns, so the current cell always stays
        ' in the capacity area.
        If e.NewRange.LeftCol < ColKey.MinCol Then e.Cancel = True
    End Sub
End Class
