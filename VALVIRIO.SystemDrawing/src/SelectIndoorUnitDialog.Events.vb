' Handles the user events of a dialog for choosing indoor units in each tubing system. These
' events cover closing, automatic versus manual pipe-length inputs, limits on grid edits, saving,
' switching, adding and deleting systems, and print, PDF and Excel output. Most actions first call
' FinishEditing on the active grid so a pending cell edit is committed, then call
' SaveData(PipingPattern.None) before working on _document. Quotation-only users get their own
' close path, which saves and checks for an unsaved document, and Dialog_FormClosing refuses to
' close while DialogResult is Ignore. The system combo lists only cooling systems, and changing
' its selection activates that system and reloads the grids.
Imports System.ComponentModel

Partial Public Class SelectIndoorUnitDialog
    Inherits DialogBase






    ''' <summary>
    ''' For quotation-only users, cancel saves first and closes only if DocumentCloseValidation
    ''' allows it; otherwise DialogResult becomes Ignore so Dialog_FormClosing blocks the close.
    ''' Other users close without saving, and every tubing system listed in the combo is removed
    ''' from the document and disposed.
    ''' </summary>
    Private Sub _cancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        If Model.RootConstants.IsQuotationOnlyUser Then
            SaveData(Model.GlobalModule.PipingPattern.None)
            If DocumentCloseValidation() Then
                If _document IsNot Nothing Then
                    ' The window bounds are stored in the app config before the document reference
                    ' is dropped, so the next opening can restore them.
                    _document.AppConfig.SetFormBounds(Me)
                    _document = Nothing
                End If
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
            Else
                ' Ignore is the marker that Dialog_FormClosing checks, so the dialog stays open
                ' and the user keeps the unsaved document.
                Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
            End If
        Else
            ' The loop runs over the combo items, not over _document.TubingSystems, so removing
            ' from the document does not change the collection being enumerated.
            For Each tubingSystem As Model.TubingSystem In _systemComboBox.Items
                _document.TubingSystems.Remove(tubingSystem)
                tubingSystem.Dispose()
            Next
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Returns True when there is no document or it is already saved. Otherwise the user answers
    ''' Yes/No/Cancel: Cancel gives False, Yes gives False only if Save fails, and No gives True, so
    ''' the close goes ahead without saving.
    ''' </summary>
    Protected Function DocumentCloseValidation() As Boolean
        Dim result As Boolean = True
        If _document IsNot Nothing AndAlso Not _document.Saved Then
            Dim answer As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show(String.Format(getString("D0001M0010"), _document.Text), "Solvimex Selection Tool", System.Windows.Forms.MessageBoxButtons.YesNoCancel, System.Windows.Forms.MessageBoxIcon.Exclamation)
            Select Case answer
                Case System.Windows.Forms.DialogResult.Cancel
                    result = False
                Case System.Windows.Forms.DialogResult.Yes
                    If _document.Save = False Then result = False
            End Select
        End If
        Return result
    End Function

    ''' <summary>
    ''' The cancel handler sets DialogResult to Ignore when DocumentCloseValidation returns False,
    ''' and any close attempt made while that value stands is cancelled here.
    ''' </summary>
    Private Sub Dialog_FormClosing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.FormClosing
        'QuotationUserでキャンセルボタン以外(ダイアログ×)でのClose処理制御
        If Me.DialogResult = Windows.Forms.DialogResult.Ignore Then
            e.Cancel = True 'Closeを拒否
        End If
    End Sub

    ''' <summary>
    ''' This handler and the manual handler below mirror each other: automatic mode disables the
    ''' three manual length inputs and their labels, and manual mode disables the farthest-length
    ''' input. One radio button fires for unchecking and the other for checking, so the two groups
    ''' end up in opposite states.
    ''' </summary>
    Private Sub _pipeLengthAutoRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _pipeLengthAutoRadioButton.CheckedChanged
        If _pipeLengthAutoRadioButton.Checked Then
            _manualMainLabel.Enabled = False
            _manualBranchingLabel.Enabled = False
            _manualIndoorunitLabel.Enabled = False
            _manualMainNumericUpDown.Enabled = False
            _manualBranchingNumericUpDown.Enabled = False
            _manualIndoorunitNumericUpDown.Enabled = False
        Else
            _manualMainLabel.Enabled = True
            _manualBranchingLabel.Enabled = True
            _manualIndoorunitLabel.Enabled = True
            _manualMainNumericUpDown.Enabled = True
            _manualBranchingNumericUpDown.Enabled = True
            _manualIndoorunitNumericUpDown.Enabled = True
        End If
    End Sub

    Private Sub _pipeLengthManualRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _pipeLengthManualRadioButton.CheckedChanged
        If _pipeLengthManualRadioButton.Checked Then
            _autoFarthestLabel.Enabled = False
            _autoFarthestNumericUpDown.Enabled = False
        Else
            _autoFarthestLabel.Enabled = True
            _autoFarthestNumericUpDown.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Cancels the edit when IsIndoorunitGridCellEditable rejects the cell, so fixed rows and
    ''' read-only cells cannot be typed into.
    ''' </summary>
    Private Sub _indoorunitsC1FlexGrid_BeforeEdit(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = TryCast(sender, C1.Win.C1FlexGrid.C1FlexGrid)
        If Not IsIndoorunitGridCellEditable(grid, e.Row, e.Col) Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Only data rows (row &gt;= Rows.Fixed) can be edited. Column 4 is editable when its cell
    ''' style's DataType is not String. In columns 5 and up, rows come in blocks of _unitRows, and
    ''' only offset 3 of each block is editable, and only if the block's first row (row - 3) carries
    ''' UserData. For example, with Fixed = 2 and _unitRows = 4, row 9 gives (9 - 2) Mod 4 = 3, so
    ''' row 6 is checked. If _unitRows is 0, the Mod throws DivideByZeroException.
    ''' </summary>
    Private Function IsIndoorunitGridCellEditable(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal row As Integer, ByVal col As Integer) As Boolean
        Dim result As Boolean = False
        If row >= grid.Rows.Fixed Then
            Select Case col
                Case 4
                    If grid.GetCellStyle(row, col).DataType IsNot GetType(String) Then result = True
                Case Is >= 5
                    Dim cell As Integer = (row - grid.Rows.Fixed) Mod _unitRows
                    Select Case cell
                        Case 3
                            '容量
                            If grid.GetCellRange(row - 3, col).UserData IsNot Nothing Then result = True
                    End Select
            End Select
        End If
        Return result
    End Function

    ''' <summary>
    ''' After any cell change, the totals and the outdoor unit are recalculated first, because the
    ''' button states below depend on the outdoor grid's Tag that this refresh leaves. Next changes
    ''' only for users who are not quotation-only, while the add-system button and the combo follow
    ''' the Tag for everyone.
    ''' </summary>
    Private Sub C1FlexGrid3_CellChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RowColEventArgs)
        RefreshTotalCapacity()
        RefreshOutdoorUnit()
        If _outdoorunitC1FlexGrid.Tag IsNot Nothing AndAlso TypeOf (_outdoorunitC1FlexGrid.Tag) Is Model.FixedOutdoorUnit Then
            If Model.RootConstants.IsQuotationOnlyUser = False Then _nextButton.Enabled = True
            _addSystemButton.Enabled = True
            _systemComboBox.Enabled = True
        Else
            If Model.RootConstants.IsQuotationOnlyUser = False Then _nextButton.Enabled = False
            _addSystemButton.Enabled = False
            _systemComboBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Nothing is saved when getActiveGrid returns Nothing. FinishEditing must come before SaveData
    ''' so the value being typed reaches the model.
    ''' </summary>
    Private Sub _save_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _saveButton.Click
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = getActiveGrid()
        If grid IsNot Nothing Then
            grid.FinishEditing()
            SaveData(Model.GlobalModule.PipingPattern.None)
            _document.Save()
        End If
    End Sub

    Private Sub _saveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _saveAsButton.Click
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = getActiveGrid()
        If grid IsNot Nothing Then
            grid.FinishEditing()
            SaveData(Model.GlobalModule.PipingPattern.None)
            _document.SaveAs()
        End If
    End Sub

    ''' <summary>
    ''' Commits any grid edit before opening the dropdown, so the save triggered by the DropDown
    ''' event sees the finished value.
    ''' </summary>
    Private Sub _systemComboBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _systemComboBox.Click
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = getActiveGrid()
        If grid IsNot Nothing Then
            grid.FinishEditing()
            _systemComboBox.DroppedDown = True
        End If
    End Sub

    ''' <summary>
    ''' Saves the system being left while the list opens, before SelectedIndexChanged runs LoadData
    ''' and replaces the grid contents. The save is skipped while the outdoor grid has no Tag.
    ''' </summary>
    Private Sub _systemComboBox_Selecting(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _systemComboBox.DropDown
        If _outdoorunitC1FlexGrid.Tag IsNot Nothing Then
            SaveData(Model.GlobalModule.PipingPattern.None)
        End If
    End Sub

    ''' <summary>
    ''' The selected system is activated before LoadData, so the grids are filled from it. The
    ''' resize handler is then called directly with Nothing arguments to recalculate column widths.
    ''' </summary>
    Private Sub _systemComboBox_Select(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _systemComboBox.SelectedIndexChanged

        Dim selectedItem = _systemComboBox.SelectedItem
        If selectedItem IsNot Nothing Then
            CType(selectedItem, Model.TubingSystem).Activate()
            LoadData()
            _indoorunitsC1FlexGrid_Resize(Nothing, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Systems are capped at 30 by WithoutFixedCount. The new one is named uniquely from the
    ''' selected system's text, so a combo with no selection would throw on .Text. It is set to
    ''' Cooling so RefreshSystemCombo will list it. If SelectDesignSystemDialog is not confirmed
    ''' with OK, the new system is removed and disposed again.
    ''' </summary>
    Private Sub _addSystemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _addSystemButton.Click
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = getActiveGrid()
        If grid IsNot Nothing Then
            grid.FinishEditing()
            SaveData(Model.GlobalModule.PipingPattern.None)
            If _document.TubingSystems.WithoutFixedCount >= 30 Then
                ' The "30" in the message text is replaced with the limit formatted for the
                ' current culture.
                System.Windows.Forms.MessageBox.Show(getString("D0001M0130").Replace("30", 30.ToString()), System.Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            Dim uniqueName As String = _document.TubingSystems.GetUniqueText(CType(_systemComboBox.SelectedItem, Model.TubingSystem).Text)
            Dim tubingSystem As Model.TubingSystem = _document.TubingSystems.Insert(_document.TubingSystems.GetNextIndex, uniqueName)
            tubingSystem.OperationMode = Model.GlobalModule.OperationModeKeys.Cooling
            If Model.GlobalModule.SelectableDxRegion Then
                tubingSystem.DxIfType = _document.ActiveSystem.DxIfType
            End If
            Dim dialog As New SelectDesignSystemDialog(_root, tubingSystem, False)
            If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                RefreshSystemCombo()
                _systemComboBox.SelectedItem = tubingSystem
            Else
                _document.TubingSystems.Remove(tubingSystem)
                tubingSystem.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletion needs at least two listed systems, so the combo never ends up empty. The combo is
    ''' rebuilt and index 0 is selected, which activates and loads another system, before the
    ''' removed system is disposed.
    ''' </summary>
    Private Sub _deleteSystemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _deleteSystemButton.Click
        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = getActiveGrid()
        If grid IsNot Nothing Then
            grid.FinishEditing()
            If _systemComboBox.Items.Count > 1 AndAlso _systemComboBox.SelectedItem IsNot Nothing Then
                If System.Windows.Forms.MessageBox.Show("Delete " & _systemComboBox.SelectedItem.ToString & "?", System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Information) = Windows.Forms.DialogResult.OK Then
                    Dim removedSystem As Model.TubingSystem = CType(_systemComboBox.SelectedItem, Model.TubingSystem)
                    _document.TubingSystems.Remove(removedSystem)
                    RefreshSystemCombo()
                    _systemComboBox.SelectedIndex = 0
                    removedSystem.Dispose()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares every editable system for output. It saves, limits the displayed values to rated
    ''' capacity, then for each system clears it, rebuilds the outdoor connection tubes when there
    ''' are several outdoor units, and reruns auto tubing, branches, connections, model numbers and
    ''' quotation pipe lengths before redrawing the information layer. The order matters because
    ''' each step works on the result of the one before.
    ''' </summary>
    Private Sub RefreshPiping()
        SaveData(Model.GlobalModule.PipingPattern.None)
        _document.Properties.ShowRatedCapacity = True
        _document.Properties.ShowEquivalentLength = False
        _document.Properties.ShowCorrectedCapacity = False
        _document.Properties.ShowCapabillities = False
        _document.Properties.ShowRquiredCapacity = False
        For Each tubingSystem As Model.TubingSystem In _document.TubingSystems
            If tubingSystem.IsEditable Then
                tubingSystem.ClearAll_forQuotationUser()
                If tubingSystem.OutdoorUnits.Count > 1 Then tubingSystem.Connection.RefreshOutdoorUnitConnectionTubes()
                tubingSystem.AutoTubing(False)
                tubingSystem.RefreshBranch()
                tubingSystem.Connection.RefreshConnections()
                tubingSystem.RefreshModelNumbers()
                tubingSystem.Connection.SetQuotationPipeLength()
                tubingSystem.Drawing.RefreshInformationLayer(False, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' The output button only commits the indoor grid edit; the actual output runs from the print,
    ''' PDF and Excel menu items.
    ''' </summary>
    Private Sub output_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _outputButton.Click
        _indoorunitsC1FlexGrid.FinishEditing()
    End Sub

    Private Sub _printMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _printMenuItem.Click
        If _document IsNot Nothing Then
            ' The piping is rebuilt before each output, so printed, PDF and Excel results reflect
            ' the saved grid data.
            RefreshPiping()
            _root.Dialogs.ShowPrintDialog()
        End If
    End Sub

    Private Sub _pdfOutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _pdfOutMenuItem.Click
        If _document IsNot Nothing Then
            RefreshPiping()
            _root.Dialogs.ShowOutputPDFDialog()
        End If
    End Sub

    Private Sub _excelOutMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _excelOutMenuItem.Click

        If _document IsNot Nothing Then
            RefreshPiping()
            _root.Dialogs.ShowOutputExcelDialog()
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if it is attached as a handler elsewhere.
    ''' </summary>
    Private Sub _stdRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RefreshOutdoorUnit()
    End Sub

    ''' <summary>
    ''' The three power-supply radio buttons share one handler because any change of voltage choice
    ''' requires reselecting the outdoor unit.
    ''' </summary>
    Private Sub _autosize230VRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _autosizeSinglePhaseRadioButton.CheckedChanged, _autosize230VRadioButton.CheckedChanged, _autosize460VRadioButton.CheckedChanged
        RefreshOutdoorUnit()
    End Sub

    Private Sub _typeCombo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _typeCombo.SelectedIndexChanged
        RefreshOutdoorUnit()
    End Sub

    ''' <summary>
    ''' Sets up the total, outdoor-unit and indoor-unit grids, then fills the system combo. Each of
    ''' the first two grids is sized to the sum of its column widths plus 2, and to row count times
    ''' default row height plus 2. For example, columns of 60, 40 and 30 give a width of 132.
    ''' weightUnitText holds the power unit text shown in the unit column.
    ''' </summary>
    Private Sub InitializeDialog()
        Dim WarmupPeriodColumnIndex As Integer = 0
        Dim widthSum As Integer
        Dim heightSum As Integer
        Dim weightUnitText As String = _unitSet.GetUnitText(Model.GlobalModule.PhysicalUnitType.Power, False)
        '能力表の初期化
        With _totalC1FlexGrid
            '幅、高さ設定
            '行高さ初期化
            Model.HighDpiInitialize.InitFlexGrid(_totalC1FlexGrid)
            widthSum = 2
            For Each column As C1.Win.C1FlexGrid.Column In .Cols
                widthSum += column.Width
            Next
            heightSum = .Rows.Count * CType(.Rows, C1.Win.C1FlexGrid.RowColCollection).DefaultSize + 2
            _totalC1FlexGrid.Size = New Size(widthSum, heightSum)


            'ヘッダーのメモリ数値
            .SetData(0, WarmupPeriodColumnIndex, getString("D0089F0000"))
            .SetData(0, 2, "HP")
            .SetData(1, WarmupPeriodColumnIndex, getString("D0024F0007"))
            .SetData(2, WarmupPeriodColumnIndex, getString("D0005F0076"))
            .SetData(3, WarmupPeriodColumnIndex, getString("D0024F0008"))

            ''単位
            .SetData(1, 2, weightUnitText)
            .SetData(2, 2, weightUnitText)
            .SetData(3, 2, weightUnitText)
            .AutoSizeRows()
        End With


        '外機詳細の初期化
        With _outdoorunitC1FlexGrid
            '幅、高さ設定
            '行高さ初期化
            Model.HighDpiInitialize.InitFlexGrid(_outdoorunitC1FlexGrid)
            widthSum = 2

            For Each column As C1.Win.C1FlexGrid.Column In .Cols
                widthSum += column.Width
            Next
            heightSum = .Rows.Count * CType(.Rows, C1.Win.C1FlexGrid.RowColCollection).DefaultSize + 2
            _outdoorunitC1FlexGrid.Size = New Size(widthSum, heightSum)

            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            ' The header cells in columns 1–2 of row 0 are merged and left-aligned; the merge
            ' takes effect only because AllowMerging is set to Custom just above.
            Dim cellrange As C1.Win.C1FlexGrid.CellRange = .GetCellRange(0, 1, 0, 2)
            cellrange.StyleNew.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.LeftCenter
            .MergedRanges.Add(cellrange)
            .SetData(0, 0, getString("D0001F0219"))
            .SetData(1, 0, getString("D0024F0007"))
            .SetData(2, 0, getString("D0024F0008"))
            ''単位
            .SetData(1, 2, weightUnitText)
            .SetData(2, 2, weightUnitText)
            .AutoSizeRows()
        End With

        _errorMessageLabel.Text = ""
        _errorMessageLabel.Visible = False

        '室内機の初期化
        For Each flexgrid As C1.Win.C1FlexGrid.C1FlexGrid In grids
            flexgrid.SuspendLayout()
            With flexgrid
                .Font = New Font("Arial", 8)

                ' Capacity columns 5 through _CapacityColumns get their own font object, in
                ' addition to the grid-wide font.
                For Col As Integer = 5 To _CapacityColumns
                    .Cols(Col).StyleNew.Font = New Font("Arial", 8)
                Next
                .SetData(0, 3, getString("D0029F0022"))
                .SetData(1, 3, getString("D0029F0023"))
                Dim bVisible As Boolean = True
                ' The PMV column is hidden when the document's second region is found in
                ' Region_ModelEnums and flagged PMVLess, unless the active system is
                ' IsJPmini_1fan.
                If Model.FixedDatas.Region_ModelEnums.ContainsKey(_document.Properties.SecondRegion) AndAlso Model.FixedDatas.Region_ModelEnums(_document.Properties.SecondRegion).PMVLess Then
                    bVisible = False
                    If _document.ActiveSystem.IsJPmini_1fan = True Then
                        bVisible = True
                    End If
                End If
                .Cols(4).Visible = bVisible                  'PMV
                .SetData(1, 4, "PMV")                   'PMV

                .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            End With
            ' The width left after the fixed indoor-unit columns is split evenly across the
            ' capacity columns. `/` yields a Double that is rounded back into the Integer, so 500
            ' / 3 gives 167.
            Dim w As Integer = flexgrid.Width - _widthIndoorUnitsWidth
            w /= (_CapacityColumns)
            SetIndoorUnitsGridWidth(flexgrid, w)
            flexgrid.ScrollBars = ScrollBars.Vertical
            AddHandler flexgrid.Resize, AddressOf _indoorunitsC1FlexGrid_Resize

        Next

        ' Selecting the active system raises SelectedIndexChanged, which activates it and loads
        ' the grids for the first time.
        RefreshSystemCombo()
        If _systemComboBox.Items.Count > 0 Then
            _systemComboBox.SelectedItem = _document.ActiveSystem
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from the document, keeping only cooling systems and leaving out those
    ''' named "Ventilators" or "Central Controls". Deletion is allowed only while more than one
    ''' system is listed.
    ''' </summary>
    Private Sub RefreshSystemCombo()
        _systemComboBox.Items.Clear()
        For Each tubingSystem As Model.TubingSystem In _document.TubingSystems
            If tubingSystem.OperationMode = Model.GlobalModule.OperationModeKeys.Cooling Then
                Dim str As String = tubingSystem.Text
                Select Case str
                    Case "Ventilators", "Central Controls"
                        'なにもしない
                    Case Else
                        _systemComboBox.Items.Add(tubingSystem)
                End Select
            End If
        Next
        _deleteSystemButton.Enabled = _systemComboBox.Items.Count > 1
    End Sub

End Class
