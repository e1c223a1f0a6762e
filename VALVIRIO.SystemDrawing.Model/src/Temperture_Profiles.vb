''' <summary>
''' Shows a modal picker that lists design temperature conditions in a C1FlexGrid and returns the
''' one the user chooses. The constructor builds a two-row header, stores the conditions and the
''' caller's unit-system flag, then fills one grid row per condition and keeps each DesignCondition
''' object as user data on column 0. OK, or a double-click on a data row, reads that object back
''' from the current row into SelectedDesignCodition and closes with DialogResult.OK. Moving to
''' another row warns when that row's unit system differs from the caller's, and resizing spreads
''' the column widths by fixed fractions.
''' </summary>
Public Class Temperture_Profiles

#Region " Windows フォーム デザイナーで生成されたコード "

    ''' <summary>
    ''' Member values 0 to 9 are used directly as grid column indices, so their order must match the
    ''' grid layout used by InitialGrid, LoadData and grid_Resize.
    ''' </summary>
    Private Enum Cols
        ProfileDescription
        Type
        InterCoolDB
        InterCoolWB
        InterCoolRH
        InterHeatDB
        OuterCoolDB
        OuterHeatWB
        FreshCoolWB
        FreshHeatDB
    End Enum

    ''' <summary>
    ''' Stays Nothing unless OK is pressed on a row whose user data is a DesignCondition, so callers
    ''' should read it only after DialogResult.OK.
    ''' </summary>
    Public ReadOnly Property SelectedDesignCodition() As DesignCondition
        Get
            Return _SelectedDesignCodition
        End Get
    End Property

    Dim _designConditions As DesignConditions = Nothing
    Dim _SelectedDesignCodition As DesignCondition

    Dim _unitTypeMetric As String = getString("D0034F0004")
    Dim _unitTypeImperial As String = getString("D0034F0005")

    ''' <summary>
    ''' Holds the caller's unit system; rows whose isImperial differs from it trigger the warning in
    ''' _profileGrid_RowColChange.
    ''' </summary>
    Dim _isImpertal As Boolean = False

    Public Sub New(ByVal designConditions As DesignConditions, ByVal isImpertal As Boolean)
        MyBase.New()

        'Windows フォーム デザイナーに必要な呼び出しです。
        InitializeComponent()

        'すべて初期化処理を InitializeComponent() 呼び出しの後に追加します。
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        initializeWindow(Me)

        Dim title As String = getString("D0027F0000")
        Me.Text = title

        Me.InitialGrid()
        HighDpiInitialize.InitFlexGrid(_profileGrid)

        ' LoadData below enumerates _designConditions, so these assignments must come before it;
        ' InitialGrid only writes header cells and needs no data.
        _designConditions = designConditions
        _isImpertal = isImpertal

        '最後にデータのロードを実行
        Me.LoadData()
    End Sub

#End Region

#Region "構成変数"


    ''' <summary>
    ''' Grid初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitialGrid()
        ' Rows 0 and 1 form the header. Columns 0 and 1 merge vertically across both rows, row 0
        ' puts one caption over each of the column groups 2-5, 6-7 and 8-9, and row 1 names the
        ' individual values, so the grid needs at least two rows.
        With _profileGrid

            '先頭行マージ
            Dim cr As C1.Win.C1FlexGrid.CellRange

            cr = .GetCellRange(0, 0, 1, 0)
            cr.Data = getString("D0027F0001")
            .MergedRanges.Add(cr)

            cr = .GetCellRange(0, 1, 1, 1)
            cr.Data = getString("D0027F0002")
            .MergedRanges.Add(cr)

            cr = .GetCellRange(0, Cols.InterCoolDB, 0, Cols.InterHeatDB)
            cr.Data = getString("D0027F0009")
            cr.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .MergedRanges.Add(cr)

            cr = .GetCellRange(0, Cols.OuterCoolDB, 0, Cols.OuterHeatWB)
            cr.Data = getString("D0027F0010")
            cr.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .MergedRanges.Add(cr)

            cr = .GetCellRange(0, Cols.FreshCoolWB, 0, Cols.FreshHeatDB)
            cr.Data = getString("D0027F0011")
            cr.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter
            .MergedRanges.Add(cr)


            ' Row 1 reuses a caption key for matching quantities, e.g. D0027F0012 heads both the
            ' internal and the outdoor cooling DB columns.
            .Item(1, Cols.InterCoolDB) = getString("D0027F0012")
            .Item(1, Cols.InterCoolWB) = getString("D0027F0013")
            .Item(1, Cols.InterCoolRH) = getString("D0027F0014")
            .Item(1, Cols.InterHeatDB) = getString("D0027F0015")
            .Item(1, Cols.OuterCoolDB) = getString("D0027F0012")

            .Item(1, Cols.OuterHeatWB) = getString("D0027F0016")
            .Item(1, Cols.FreshCoolWB) = getString("D0027F0013")
            .Item(1, Cols.FreshHeatDB) = getString("D0027F0015")

            .Rows(1).StyleNew.Font = New Font("Arial", 8.0F, FontStyle.Regular)
            .Rows(1).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

        End With
    End Sub

    ''' <summary>
    ''' Gridデータロード
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadData()

        ' Cutting back to the fixed row count removes earlier data rows but keeps the header, so a
        ' repeated call does not duplicate rows.
        _profileGrid.Rows.Count = _profileGrid.Rows.Fixed()

        Dim celsius As String = UnitSetting.PhysicalUnitLongText(PhysicalUnit.Celsius)
        Dim fa As String = UnitSetting.PhysicalUnitLongText(PhysicalUnit.FahrenHeit)

        Dim unitType As String

        Dim format As String = "0.0"
        For Each designCondition As DesignCondition In _designConditions
            ' Each row uses its own condition's unit text rather than _isImpertal, so metric and
            ' imperial rows can appear side by side.
            unitType = If(designCondition.isImperial, fa, celsius)

            '最後にデータset
            _profileGrid.Rows.Add()
            Dim rowIndex As Integer = _profileGrid.Rows.Count - 1

            With _profileGrid
                .Rows(rowIndex).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter

                .Item(rowIndex, Cols.ProfileDescription) = designCondition.Name
                .Item(rowIndex, Cols.Type) = If(designCondition.isImperial, _unitTypeImperial, _unitTypeMetric)
                ' Values get one decimal place and a unit suffix; a cooling DB of 26 shows as
                ' "26.0" followed by the Celsius text.
                .Item(rowIndex, Cols.InterCoolDB) = designCondition.Internal.DB.Cooling.ToString(format) + unitType
                .Item(rowIndex, Cols.InterCoolWB) = designCondition.Internal.WB.Cooling.ToString(format) + unitType
                ' Relative humidity uses the default ToString with no fixed decimals and gets a
                ' percent sign instead of a unit.
                .Item(rowIndex, Cols.InterCoolRH) = designCondition.Internal.RH.Cooling.ToString() & "%"
                .Item(rowIndex, Cols.InterHeatDB) = designCondition.Internal.DB.Heating.ToString(format) + unitType
                .Item(rowIndex, Cols.OuterCoolDB) = designCondition.Outdoor.DB.Cooling.ToString(format) + unitType
                .Item(rowIndex, Cols.OuterHeatWB) = designCondition.Outdoor.WB.Heating.ToString(format) + unitType
                .Item(rowIndex, Cols.FreshCoolWB) = designCondition.FreshAir.WB.Cooling.ToString(format) + unitType
                .Item(rowIndex, Cols.FreshHeatDB) = designCondition.FreshAir.DB.Heating.ToString(format) + unitType

                ' The entity is attached to column 0 of the row, where _okButton_Click and
                ' _profileGrid_RowColChange read it back.
                .SetUserData(rowIndex, 0, designCondition)
            End With

        Next

        ' The text columns override the right alignment that each data row was given above.
        _profileGrid.Cols(0).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
        _profileGrid.Cols(1).StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter

    End Sub
    Private Sub _okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _okButton.Click
        ' Only a current row below the fixed header rows counts as a selection; otherwise the user
        ' is prompted and the dialog stays open.
        If _profileGrid.Row >= _profileGrid.Rows.Fixed Then

            Dim entity As DesignCondition = TryCast(_profileGrid.GetUserData(_profileGrid.Row, 0), DesignCondition)

            If entity IsNot Nothing Then
                _SelectedDesignCodition = entity
            End If

            ' DialogResult is set before closing so a ShowDialog caller sees OK and can then read
            ' SelectedDesignCodition.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            Dim msg As String = getString("D0027M0000")   '選択を促すメッセージ
            MessageBox.Show(Me, msg, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    Private Sub _cancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _cancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Holds the row seen at the previous RowColChange, so a real row change can be told apart from
    ''' a column move within the same row.
    ''' </summary>
    Dim _activeRow As Integer = 0

    Private Sub _profileGrid_RowColChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles _profileGrid.RowColChange

        If _profileGrid.Row >= _profileGrid.Rows.Fixed Then
            '条件選択時のチェック
            Dim entity As DesignCondition = TryCast(_profileGrid.GetUserData(_profileGrid.Row, 0), DesignCondition)

            ' Comparing against _activeRow stops the warning from repeating when only the column
            ' changes on the same row.
            If entity IsNot Nothing AndAlso _activeRow <> _profileGrid.Row Then

                If entity.isImperial <> _isImpertal Then
                    Dim msg As String = getString("D0027M0001") '異なる単位系を選択するとシステム単位系が変わってしまうというメッセージ
                    MessageBox.Show(Me, msg, Me.Text, MessageBoxButtons.OK)
                End If

            End If

        End If
        ' Updated on every change, header rows included, so returning to a row after visiting
        ' another one warns again.
        _activeRow = _profileGrid.Row

    End Sub

    Private Sub _profileGrid_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _profileGrid.MouseDoubleClick

        Dim hitTest As C1.Win.C1FlexGrid.HitTestInfo = _profileGrid.HitTest(e.Location)

        Dim rowIndex As Integer = hitTest.Row

        ' A hit outside any cell gives a negative row, and the DataIndex check filters out
        ' non-data rows, so only a double-click on a data row confirms through the OK button's
        ' logic.
        If rowIndex >= 0 AndAlso _profileGrid.Rows(rowIndex).DataIndex >= 0 Then
            _okButton.PerformClick()
        End If

    End Sub

    Private Sub grid_Resize(sender As Object, e As EventArgs) Handles _profileGrid.Resize

        '20110920 コントロールのresizeで描写出来ない場合がある為に追加
        _profileGrid.SuspendLayout()

        Dim width As Integer = 0
        ' Widths are fractions of the grid width minus 20: 0.21 for the description, 0.15 for the
        ' type and 0.08 for each of the eight value columns, which totals 1.00. For example, a
        ' 520-wide grid leaves 500, giving 105, 75 and 40 each.
        For Each col As Cols In [Enum].GetValues(GetType(Cols))
            Select Case col
                Case Cols.ProfileDescription
                    _profileGrid.Cols(col).Width = (_profileGrid.Width - 20) * 0.21
                    width += (_profileGrid.Width - 20) * 0.16

                Case Cols.Type
                    _profileGrid.Cols(col).Width = (_profileGrid.Width - 20) * 0.15
                    width += (_profileGrid.Width - 20) * 0.14

                Case Else
                    _profileGrid.Cols(col).Width = (_profileGrid.Width - 20) * 0.08
                    width += (_profileGrid.Width - 20) * 0.08

            End Select

        Next

        _profileGrid.ResumeLayout()

    End Sub

#End Region
End Class
