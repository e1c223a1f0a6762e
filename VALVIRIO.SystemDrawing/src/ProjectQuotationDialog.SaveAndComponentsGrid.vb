' Moves the quotation dialog's edits back into _quotationData, and fills, sizes and validates the
' components grid. LoadComponentsData adds one grid row per _componentsItemDatas entry, stores the
' item as user data at column 2, then adds subtotal node rows. SaveData later walks the
' components, pipe, refrigerant and custom grids, skips node rows and rows without user data, and
' rebuilds UnitPricingDatas from the prices typed in. The grid's event handlers check edits to the
' price column and handle keyboard movement, and FormClosing keeps the dialog open when
' DialogResult is Abort.
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class ProjectQuotationDialog
    Inherits DialogBase

    ''' <summary>
    ''' Save datas
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveData()

        _quotationData.QuoteNumber = ConvertValue.ToInt(_quoteNumberTextBox.Text)
        _quotationData.QuoteReference = _quoteRegerenceTextBox.Text

        _quotationData.MarkUp = TextTools.GetNumValue(_markupNumericUpDown, False)

        _quotationData.Revision = ConvertValue.ToInt(_revisionTextBox.Text)

        _quotationData.Notes = _notesTextBox.Text

        ' The list is cleared and rebuilt from the four grids, so an entry that has no grid row
        ' with user data is dropped on save.
        _quotationData.UnitPricingDatas.Clear()
        Dim unitPricingData As UnitPricingData
        ' Rows before Rows.Fixed are headers, and node rows are the subtotal rows added by
        ' LoadComponentsData, which carry no pricing data.
        For i As Integer = _componentsGrid.Rows.Fixed To _componentsGrid.Rows.Count - 1
            Dim row As Row = _componentsGrid.Rows(i)
            If row.IsNode Then Continue For
            If _componentsGrid.GetUserData(i, 2) Is Nothing Then Continue For
            unitPricingData = DirectCast(_componentsGrid.GetUserData(i, 2), UnitPricingData)

            Dim canAdd As Boolean = False

            ' For outdoor units, Japanese LC details and Large PAC details, a row whose
            ' masterDataKey and objectKey match an entry already in the list is merged into that
            ' entry instead of being added again.
            If _quotationData.UnitPricingDatas.Count > 0 AndAlso LC_QuotationDialog.IsInclude(unitPricingData.objectKey, UnitPriceObjectKeys.OutdoorUnit, UnitPriceObjectKeys.LCDetail_JP, UnitPriceObjectKeys.LargePACDetail) Then
                For k As Integer = 0 To _quotationData.UnitPricingDatas.Count - 1

                    If _quotationData.UnitPricingDatas(k).masterDataKey = unitPricingData.masterDataKey AndAlso _quotationData.UnitPricingDatas(k).objectKey = unitPricingData.objectKey Then
                        Dim masterDataKey As Integer = 0
                        If Integer.TryParse(unitPricingData.masterDataKey, masterDataKey) = True Then
                            Select Case unitPricingData.objectKey
                                Case UnitPriceObjectKeys.OutdoorUnit
                                    ' Continue For here moves on to the next k and leaves this
                                    ' entry alone when the key is not in the master table.
                                    If FixedDatas.OutdoorUnits.Contains(masterDataKey) = False Then Continue For
                                    unitPricingData = _quotationData.UnitPricingDatas(k)
                                    ' Column 2 holds the model text. If it equals the unit's
                                    ' AntiCorrosionName, the column 4 price goes to
                                    ' antiCorrosionPrice, otherwise to price. For example, a base
                                    ' row first adds the entry with its price, and a later
                                    ' anti-corrosion row then sets antiCorrosionPrice on that same
                                    ' entry.
                                    If FixedDatas.OutdoorUnits.Item(masterDataKey).AntiCorrosionName = _componentsGrid.Item(i, 2).ToString() Then
                                        unitPricingData.antiCorrosionPrice = ConvertValue.ToDecimal(row.Item(4).ToString())
                                    Else
                                        unitPricingData.price = ConvertValue.ToDecimal(row.Item(4).ToString())
                                    End If
                                    canAdd = True
                                    ' The updated entry is removed and appended, so it moves to
                                    ' the end of the list. canAdd stops the row from being added a
                                    ' second time below.
                                    _quotationData.UnitPricingDatas.RemoveAt(k)
                                    _quotationData.UnitPricingDatas.Add(unitPricingData)
                                Case UnitPriceObjectKeys.LCDetail_JP
                                    If FixedDatas.LCDetails_JP.Contains(masterDataKey) = False Then Continue For

                                    unitPricingData = _quotationData.UnitPricingDatas(k)
                                    ' This is the same merge as for outdoor units, but the
                                    ' anti-corrosion name is read from the detail's OutdoorUnit.
                                    If FixedDatas.LCDetails_JP.Item(CInt(unitPricingData.masterDataKey)).OutdoorUnit.AntiCorrosionName = _componentsGrid.Item(i, 2).ToString() Then
                                        unitPricingData.antiCorrosionPrice = ConvertValue.ToDecimal(row.Item(4).ToString())
                                    Else
                                        unitPricingData.price = ConvertValue.ToDecimal(row.Item(4).ToString())
                                    End If
                                    canAdd = True
                                    _quotationData.UnitPricingDatas.RemoveAt(k)
                                    _quotationData.UnitPricingDatas.Add(unitPricingData)
                                Case UnitPriceObjectKeys.LargePACDetail
                                    If FixedDatas.LargePACDetails.Contains(masterDataKey) = False Then Continue For

                                    unitPricingData = _quotationData.UnitPricingDatas(k)
                                    If FixedDatas.LargePACDetails.Item(CInt(unitPricingData.masterDataKey)).OutdoorUnit.AntiCorrosionName = _componentsGrid.Item(i, 2).ToString() Then
                                        unitPricingData.antiCorrosionPrice = ConvertValue.ToDecimal(row.Item(4).ToString())
                                    Else
                                        unitPricingData.price = ConvertValue.ToDecimal(row.Item(4).ToString())
                                    End If
                                    canAdd = True
                                    _quotationData.UnitPricingDatas.RemoveAt(k)
                                    _quotationData.UnitPricingDatas.Add(unitPricingData)
                            End Select
                        End If
                    End If

                Next
            End If

            ' No earlier entry matched, so this row becomes a new entry. The same anti-corrosion
            ' test decides which price field gets the value.
            If canAdd = False Then
                If LC_QuotationDialog.IsInclude(unitPricingData.objectKey, UnitPriceObjectKeys.OutdoorUnit, UnitPriceObjectKeys.LCDetail_JP, UnitPriceObjectKeys.LargePACDetail) Then

                    Select Case unitPricingData.objectKey
                        Case UnitPriceObjectKeys.OutdoorUnit
                            Dim masterDataKey As Integer = 0
                            ' If the key is not numeric or not in OutdoorUnits, neither price
                            ' field is set, but the entry is still added below.
                            If Integer.TryParse(unitPricingData.masterDataKey, masterDataKey) = True AndAlso FixedDatas.OutdoorUnits.Contains(masterDataKey) = True Then

                                If FixedDatas.OutdoorUnits.Item(masterDataKey).AntiCorrosionName = _componentsGrid.Item(i, 2).ToString() Then
                                    unitPricingData.antiCorrosionPrice = ConvertValue.ToDecimal(row.Item(4).ToString())
                                Else
                                    unitPricingData.price = ConvertValue.ToDecimal(row.Item(4).ToString())
                                End If
                            End If

                        Case UnitPriceObjectKeys.LCDetail_JP
                            ' This lookup expects masterDataKey to convert with CInt and to exist
                            ' in LCDetails_JP.
                            If FixedDatas.LCDetails_JP.Item(CInt(unitPricingData.masterDataKey)).OutdoorUnit.AntiCorrosionName = _componentsGrid.Item(i, 2).ToString() Then
                                unitPricingData.antiCorrosionPrice = ConvertValue.ToDecimal(row.Item(4).ToString())
                            Else
                                unitPricingData.price = ConvertValue.ToDecimal(row.Item(4).ToString())
                            End If

                        Case UnitPriceObjectKeys.LargePACDetail
                            If FixedDatas.LargePACDetails.Item(CInt(unitPricingData.masterDataKey)).OutdoorUnit.AntiCorrosionName = _componentsGrid.Item(i, 2).ToString() Then
                                unitPricingData.antiCorrosionPrice = ConvertValue.ToDecimal(row.Item(4).ToString())
                            Else
                                unitPricingData.price = ConvertValue.ToDecimal(row.Item(4).ToString())
                            End If

                    End Select

                Else
                    unitPricingData.price = ConvertValue.ToDecimal(row.Item(4).ToString())
                End If
                ' Component entries are not tied to a tubing system, so the key is set to 0.
                unitPricingData.tubingSystemKey = 0
                _quotationData.UnitPricingDatas.Add(unitPricingData)
            End If
        Next

        ' Pipe rows keep their pricing object as user data at column 0 and their price in column
        ' 5.
        For i As Integer = _pipeGrid.Rows.Fixed To _pipeGrid.Rows.Count - 1
            Dim row As Row = _pipeGrid.Rows(i)
            If row.IsNode Then Continue For
            If _pipeGrid.GetUserData(i, 0) Is Nothing Then Continue For
            unitPricingData = DirectCast(_pipeGrid.GetUserData(i, 0), UnitPricingData)
            unitPricingData.price = ConvertValue.ToDecimal(row.Item(5).ToString())
            unitPricingData.tubingSystemKey = 0
            _quotationData.UnitPricingDatas.Add(unitPricingData)
        Next

        ' Refrigerant rows with an empty column 5 are skipped. The price comes from column 4, and
        ' the tubing system key comes from user data at column 0, so each entry stays linked to
        ' its system.
        For i As Integer = _refrigerantGrid.Rows.Fixed To _refrigerantGrid.Rows.Count - 1
            Dim row As Row = _refrigerantGrid.Rows(i)
            If row.IsNode Then Continue For
            If row.Item(5) Is Nothing Then Continue For
            If _refrigerantGrid.GetUserData(row.Index, 1) Is Nothing Then Continue For
            unitPricingData = DirectCast(_refrigerantGrid.GetUserData(i, 1), UnitPricingData)
            unitPricingData.price = ConvertValue.ToDecimal(row.Item(4).ToString())
            unitPricingData.tubingSystemKey = CInt(_refrigerantGrid.GetUserData(row.Index, 0))

            _quotationData.UnitPricingDatas.Add(unitPricingData)
        Next

        For i As Integer = _customGrid.Rows.Fixed To _customGrid.Rows.Count - 1
            Dim row As Row = _customGrid.Rows(i)
            If row.IsNode Then Continue For
            ' Custom rows without a description are skipped. masterDataKey is cleared because
            ' these lines are free text built from columns 0 to 2.
            If row.Item(0) Is Nothing OrElse row.Item(0).Equals("") Then Continue For
            If row.IsNode Then Continue For
            If _customGrid.GetUserData(row.Index, 0) Is Nothing Then Continue For

            unitPricingData = DirectCast(_customGrid.GetUserData(i, 0), UnitPricingData)
            unitPricingData.masterDataKey = ""
            unitPricingData.description = row.Item(0).ToString()
            unitPricingData.quantity = CInt(row.Item(1))
            unitPricingData.price = ConvertValue.ToDecimal(row.Item(2).ToString())
            unitPricingData.tubingSystemKey = 0
            _quotationData.UnitPricingDatas.Add(unitPricingData)
        Next

    End Sub

    Private Sub ProjectQuotationDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' A DialogResult of Abort cancels the close. Resetting it to None stops the next close
        ' attempt from being blocked as well.
        If Me.DialogResult = System.Windows.Forms.DialogResult.Abort Then
            e.Cancel = True
            Me.DialogResult = System.Windows.Forms.DialogResult.None
        End If

    End Sub

    Private Sub ComponentsGrid_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _componentsGrid.AfterEdit
        ' Follow-up work after an edit is left to AfterEditTab.
        AfterEditTab(_componentsGrid)
    End Sub

    ''' <summary>
    ''' Only edits to column 4, the unit price, are checked. Subtotal rows and rows without user
    ''' data are ignored.
    ''' </summary>
    Private Sub ComponentsGrid_ValidateEditt(sender As Object, e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles _componentsGrid.ValidateEdit

        Try
            If _componentsGrid.Col = 4 Then
                Dim newMarkup As Decimal = GetMarkUp()
                Dim row As Row = _componentsGrid.Rows(_componentsGrid.Row)
                If row.IsNode Then Return
                If _componentsGrid.GetUserData(_componentsGrid.Row, 2) Is Nothing Then Return
                Dim addPrice As Decimal = GetMarkUp(newMarkup, row.Item(3), _componentsGrid.Editor.Text)
                Dim minusPrice As Decimal = GetMarkUp(newMarkup, row.Item(3), row.Item(4))
                ' The total swaps the old marked-up price for the new one. For example, a total of
                ' 1000, an old value of 100 and a new value of 150 give 1050.
                Dim total As Decimal = Decimal.Add(Decimal.Subtract(Decimal.Parse(_totalTextBox.Text), minusPrice), addPrice)
            End If
        Catch ex As Exception
            ' Any failure, such as a total text that Decimal.Parse rejects, is shown to the user,
            ' and e.Cancel keeps the cell in edit mode.
            MessageBox.Show(ex.Message)
            e.Cancel = True
            Return
        End Try

    End Sub

    Private Sub ComponentsGrid_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles _componentsGrid.KeyDown
        ' Column 4 is passed as the price column, and the result of IsFocusInNextRow decides
        ' whether the key press counts as handled.
        e.Handled = IsFocusInNextRow(_componentsGrid, 4, e.KeyCode, e.Shift)
    End Sub

    ''' <summary>
    ''' This repeats the KeyDown check while the cell editor is open, so keys behave the same in and
    ''' out of editing.
    ''' </summary>
    Private Sub ComponentsGrid_KeyDownEdit(sender As Object, e As C1.Win.C1FlexGrid.KeyEditEventArgs) Handles _componentsGrid.KeyDownEdit
        ' Check next row
        e.Handled = IsFocusInNextRow(_componentsGrid, 4, e.KeyCode, e.Shift)
    End Sub

    Private Sub LoadComponentsData()
        ' Cutting the count back to the fixed rows removes earlier rows and subtotals, so
        ' reloading does not duplicate them.
        _componentsGrid.Rows.Count = _componentsGrid.Rows.Fixed

        For Each key As String In _componentsItemDatas.Keys
            Dim componentsItemData As ComponetsItemValue = _componentsItemDatas(key)

            Dim row As Row = _componentsGrid.Rows.Add()
            row.Item(1) = componentsItemData.Type
            row.Item(0) = componentsItemData.description
            row.Item(2) = componentsItemData.Model
            row.Item(3) = componentsItemData.quantity
            row.Item(4) = componentsItemData.price
            ' The line total in column 5 is quantity times unit price, for example 3 × 200 = 600.
            row.Item(5) = CDec(componentsItemData.quantity) * componentsItemData.price
            ' The item is stored as user data at column 2, where SaveData and
            ' ComponentsGrid_ValidateEditt read it back.
            _componentsGrid.SetUserData(row.Index, 2, componentsItemData.Item)
        Next

        _componentsGrid.ShowSortPosition = ShowSortPositionEnum.None
        ' The rows are sorted by description and then by type, which is column 1, so the rows for
        ' each type end up next to each other for grouping.
        _componentsGrid.Sort(SortFlags.Ascending, 0)
        _componentsGrid.Sort(SortFlags.Ascending, 1)

        _componentsGrid.Tree.Column = 0
        _componentsGrid.Tree.Style = TreeStyleFlags.Simple

        ' The old subtotals are cleared, then a grand total of column 5 and a per-type subtotal
        ' are added. The per-type caption fills {0} with the group value. These subtotal rows are
        ' the nodes that the other methods skip.
        _componentsGrid.Subtotal(AggregateEnum.Clear)
        _componentsGrid.Subtotal(AggregateEnum.Sum, -1, -1, 5, getString("D0088F0000"))
        _componentsGrid.Subtotal(AggregateEnum.Sum, 0, 1, 5, getString("D0020F0007") + " {0}")

        _componentsGrid.AutoSizeCols()

        ' Column 1 is only used for grouping, so after autosizing it is hidden by setting its
        ' width to 0.
        _componentsGrid.Cols(1).Width = 0

        _componentsGrid.Cols(4).Width += 50
        ' Extra width is added to the price and total columns so that values raised by the markup
        ' still fit.
        _componentsGrid.Cols(5).Width += _maxMarkupValue

        Dim gridWidth As Integer = 0
        For i As Integer = 0 To _componentsGrid.Cols.Count - 1
            gridWidth += _componentsGrid.Cols(i).Width
        Next

        Dim remainderSpace As Integer = _componentsGrid.Width - _scrollBarWidth - gridWidth
        If remainderSpace > 0 Then
            ' Leftover width is split between the description and model columns. For example, a
            ' grid 800 wide with a scroll bar of 17 and columns of 600 leaves 183, and Floor(91.5)
            ' − 3 = 88 is added to each column.
            Dim halfSpace As Integer = CInt(Math.Floor(remainderSpace / 2)) - 3
            _componentsGrid.Cols(0).Width += halfSpace
            _componentsGrid.Cols(2).Width += halfSpace
        End If

    End Sub

End Class
