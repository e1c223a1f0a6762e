' Prices and totals the quotation dialog's four grids: components, pipe, refrigerant charge and
' custom items. The Get button copies a client's unit prices into the price cells of the first
' three grids. AfterEditTab then recomputes each row's marked-up amount, rebuilds the grids'
' subtotal rows and sums their grand-total rows into the total box. The markup box holds a
' percentage that becomes a factor of 1 + p/100; _preMarkUp keeps the last value that recomputed
' without error, so a failed edit can be rolled back. On close, the quote number and revision are
' checked before SaveData runs.
Imports System.Text
Imports VALVIRIO.SystemDrawing.Model
Imports OBDALIA.Common
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports C1.Win.C1FlexGrid

''' <summary>
''' ProjectQuotationDialog
''' </summary>
Partial Public Class ProjectQuotationDialog
    Inherits DialogBase

#Region "Properties"

#End Region

#Region "Event"
    ''' <summary>
    ''' Reprices every data row from the selected client's unit-price list. Pricing rows are the
    ''' non-node rows whose user data holds UnitPricingData: components in column 2, pipe in column
    ''' 0, refrigerant in column 1. Each replaced price is saved by row index first, so a failed
    ''' recalculation can restore all three grids together.
    ''' </summary>
    Private Sub GetToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _getToolStripButton.Click
        If _toolStripComboBox.SelectedItem IsNot Nothing Then

            _toolStripComboBox.Focus()
            Dim clientData As ClientData = CType(_toolStripComboBox.SelectedItem, ClientData)
            ' A client with no price list changes nothing.
            If clientData.UnitPricing Is Nothing Then Exit Sub

            Dim componentOldList As New Dictionary(Of Integer, Object)
            Dim pipeOldList As New Dictionary(Of Integer, Object)
            Dim refrigerantOldList As New Dictionary(Of Integer, Object)

            '' Components
            Dim dr As C1.Win.C1FlexGrid.Row = Nothing
            For index As Integer = _componentsGrid.Rows.Fixed To _componentsGrid.Rows.Count - 1
                dr = _componentsGrid.Rows(index)
                If Not dr.IsNode Then
                    If _componentsGrid.GetUserData(index, 2) Is Nothing Then
                        Continue For
                    End If

                    Dim objData As UnitPricingData = CType(_componentsGrid.GetUserData(dr.Index, 2), UnitPricingData)

                    ' Only the object key and master-data key are passed here, so the lookup
                    ' matches on those two keys alone.
                    Dim unitPricing As UnitPricingData = GetPriceItem(clientData.UnitPricing, objData.objectKey, objData.masterDataKey, Nothing, 0)
                    ' Stored before the price is overwritten, so the catch block can put back
                    ' exactly the cells this loop changed.
                    componentOldList.Add(index, dr.Item(4))

                    Select Case objData.objectKey
                        Case UnitPriceObjectKeys.OutdoorUnit
                            If FixedDatas.OutdoorUnits.Contains(objData.masterDataKey) Then
                                ' The anti-corrosion price applies only when the row's column 2
                                ' text equals the master unit's anti-corrosion name. For example,
                                ' a row named like the anti-corrosion variant takes
                                ' antiCorrosionPrice and any other name takes the normal price.
                                If (FixedDatas.OutdoorUnits(objData.masterDataKey).AntiCorrosionName = dr.Item(2).ToString) Then
                                    dr.Item(4) = unitPricing.antiCorrosionPrice
                                Else
                                    dr.Item(4) = unitPricing.price
                                End If
                            Else
                                ' Units that are not in the master table fall back to the normal
                                ' price.
                                dr.Item(4) = unitPricing.price
                            End If
                        Case UnitPriceObjectKeys.LCUnitJP
                            If FixedDatas.LCDetails_JP.Contains(objData.masterDataKey) Then
                                If (FixedDatas.LCDetails_JP(objData.masterDataKey).OutdoorUnit.AntiCorrosionName = dr.Item(2).ToString) Then
                                    dr.Item(4) = unitPricing.antiCorrosionPrice
                                Else
                                    dr.Item(4) = unitPricing.price
                                End If
                            Else
                                dr.Item(4) = unitPricing.price
                            End If
                        Case UnitPriceObjectKeys.LargePAC
                            If FixedDatas.LargePACDetails.Contains(objData.masterDataKey) Then
                                If (FixedDatas.LargePACDetails(objData.masterDataKey).OutdoorUnit.AntiCorrosionName = dr.Item(2).ToString) Then
                                    dr.Item(4) = unitPricing.antiCorrosionPrice
                                Else
                                    dr.Item(4) = unitPricing.price
                                End If
                            Else
                                dr.Item(4) = unitPricing.price
                            End If
                        Case Else
                            dr.Item(4) = unitPricing.price
                    End Select
                End If
            Next


            '' Pipe
            For index As Integer = _pipeGrid.Rows.Fixed To _pipeGrid.Rows.Count - 1
                dr = _pipeGrid.Rows(index)
                If Not dr.IsNode Then
                    If _pipeGrid.GetUserData(index, 0) Is Nothing Then
                        Continue For
                    End If
                    Dim objData As UnitPricingData = CType(_pipeGrid.GetUserData(dr.Index, 0), UnitPricingData)
                    Dim unitPricing As UnitPricingData = GetPriceItem(clientData.UnitPricing, objData.objectKey, objData.masterDataKey, Nothing, 0)
                    pipeOldList.Add(index, dr.Item(5))
                    dr.Item(5) = unitPricing.price
                End If
            Next

            '' Refrigerant Charge
            For index As Integer = _refrigerantGrid.Rows.Fixed To _refrigerantGrid.Rows.Count - 1
                dr = _refrigerantGrid.Rows(index)
                ' Refrigerant rows with an empty price cell are skipped before the node test, so
                ' they keep no price and get no markup.
                If dr.Item(4) Is Nothing Then Continue For
                If Not dr.IsNode Then
                    If _refrigerantGrid.GetUserData(index, 1) Is Nothing Then
                        Continue For
                    End If
                    Dim objData As UnitPricingData = CType(_refrigerantGrid.GetUserData(dr.Index, 1), UnitPricingData)
                    Dim unitPricing As UnitPricingData = GetPriceItem(clientData.UnitPricing, objData.objectKey, objData.masterDataKey, Nothing, 0)
                    refrigerantOldList.Add(index, dr.Item(4))
                    dr.Item(4) = unitPricing.price
                End If
            Next

            ' Recalculation can throw, for example when a grid value cannot be converted during
            ' markup or totalling.
            Try
                AfterEditTab()
            Catch ex As Exception
                ' Restores the previous prices, then recomputes so that amounts, subtotals and the
                ' total match the restored values before the message is shown.
                For Each index As Integer In componentOldList.Keys
                    _componentsGrid.Rows(index).Item(4) = componentOldList(index)
                Next

                For Each index As Integer In pipeOldList.Keys
                    _pipeGrid.Rows(index).Item(5) = pipeOldList(index)
                Next

                For Each index As Integer In refrigerantOldList.Keys
                    _refrigerantGrid.Rows(index).Item(4) = refrigerantOldList(index)
                Next

                AfterEditTab()
                MessageBox.Show(ex.Message)
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Opens the unit-pricing editor modally, starting from the selected client's text (empty when
    ''' nothing is selected). It then reloads the client list, because the editor may have added or
    ''' removed clients.
    ''' </summary>
    Private Sub EditToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _editToolStripButton.Click
        Dim comboText As String = ""
        If _toolStripComboBox.SelectedItem IsNot Nothing Then
            comboText = _toolStripComboBox.SelectedItem.ToString
        End If

        Dim _editUnitPricing As New UnitPricing(_root, comboText, False)
        _editUnitPricing.ShowDialog(Me)
        _editUnitPricing.Dispose()
        InitializeComboBox()

    End Sub

    ''' <summary>
    ''' On Enter, a typed markup of 100 or more is cut back to the text "100" before the control
    ''' commits it. Text that is not numeric is left alone.
    ''' </summary>
    Private Sub _markupNumericUpDown_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _markupNumericUpDown.KeyDown
        If e.KeyCode = Keys.Enter Then
            If IsNumeric(_markupNumericUpDown.Text) Then
                If CDec(_markupNumericUpDown.Text) >= 100 Then
                    _markupNumericUpDown.Text = "100"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each committed markup change recalculates all the grids. _preMarkUp is updated only after
    ''' that succeeds.
    ''' </summary>
    Private Sub MarkupNumericUpDown_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _markupNumericUpDown.ValueChanged
        Try
            AfterEditTab()
            _preMarkUp = _markupNumericUpDown.Value
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ' Setting the value back raises ValueChanged again, which recomputes the grids with
            ' the previous markup.
            _markupNumericUpDown.Value = _preMarkUp
            _markupNumericUpDown.Focus()
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Saves only when both the quote number and the revision pass CheckIsInteger. On failure, a
    ''' warning is shown, the faulty box gets focus, DialogResult is set to Abort and SaveData is
    ''' skipped.
    ''' </summary>
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Dim message As String = _quoteNumberTextBox.Text

        If Not CheckIsInteger(message) Then
            MessageBox.Show(getString("D0050M0000"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            _quoteNumberTextBox.Focus()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Exit Sub
        End If

        message = _revisionTextBox.Text

        If Not CheckIsInteger(message) Then
            MessageBox.Show(getString("D0050M0001"), Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            _revisionTextBox.Focus()
            Me.DialogResult = Windows.Forms.DialogResult.Abort
            Exit Sub
        End If

        SaveData()
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Sets each named column's caption from the resource text keyed by the column name. Pipe
    ''' column 5 is the exception: its resource text is used as a format string filled with
    ''' _captionUnitText. The method also styles grand-total rows grey and level-0 subtotal rows
    ''' light yellow, both in bold.
    ''' </summary>
    Private Sub InitializeGrid(ByVal grid As C1FlexGrid)
        For index As Integer = 0 To grid.Cols.Count - 1
            If grid.Cols(index).Name.Length > 0 Then
                If (grid.Name.Equals(_pipeGrid.Name) AndAlso index = 5) Then
                    Dim resourceUtility As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
                    grid.Cols(index).Caption = String.Format(resourceUtility.GetString(grid.Cols(index).Name), _captionUnitText)
                Else
                    grid.Cols(index).Caption = getString(grid.Cols(index).Name)
                End If
            End If
        Next

        Dim style1 As CellStyle = grid.Styles(CellStyleEnum.GrandTotal)
        style1.BackColor = SystemColors.Control
        style1.ForeColor = Color.Black
        style1.Font = New Font(Me.Font, FontStyle.Bold)

        Dim style2 As CellStyle = grid.Styles(CellStyleEnum.Subtotal0)
        style2.BackColor = Color.LightYellow
        style2.ForeColor = Color.Black
        style2.Font = New Font(Me.Font, FontStyle.Bold)

    End Sub

    ''' <summary>
    ''' Rebuilds the client drop-down from the keys of the user's client dictionary. The earlier
    ''' selection is kept when the list still contains that object; otherwise the first client is
    ''' selected. An empty list leaves nothing selected.
    ''' </summary>
    Private Sub InitializeComboBox()
        Dim BackupSelectedItem As Object = _toolStripComboBox.SelectedItem
        _toolStripComboBox.Items.Clear()
        For Each key As ClientData In _idlgArgs.AppConfig.UserClientData.UserClientDict.Keys
            _toolStripComboBox.Items.Add(key)
        Next

        If BackupSelectedItem IsNot Nothing Then
            If _toolStripComboBox.Items.Contains(BackupSelectedItem) Then
                _toolStripComboBox.SelectedItem = BackupSelectedItem
                Exit Sub
            End If
        End If

        If _toolStripComboBox.Items.Count > 0 Then
            _toolStripComboBox.SelectedIndex = 0
        End If

    End Sub

    Private Sub LoadData()
        Me._quoteNumberTextBox.Text = _quotationData.QuoteNumber.ToString
        Me._quoteRegerenceTextBox.Text = _quotationData.QuoteReference

        '小数点の桁数を更新する
        Dim markUpLen As Integer = CheckDecimalLength(_quotationData.MarkUp.ToString)
        ' The decimal places are set from the stored markup's digits before the value is assigned.
        ' For example, a markup of 12.345 gives 3 places, so the control shows every stored digit.
        _markupNumericUpDown.DecimalPlaces = markUpLen
        TextTools.SetNumValue(Me._markupNumericUpDown, _quotationData.MarkUp)

        Me._revisionTextBox.Text = _quotationData.Revision.ToString
        Me._notesTextBox.Text = _quotationData.Notes
        ' The grids are filled after the header fields; recalculation is left to AfterEditTab.
        Me.LoadComponentsData()
        Me.LoadPipeData()
        Me.LoadRefrigerantData()
        Me.LoadCustomItemsData()
    End Sub

    ''' <summary>
    ''' Adds up the grand-total row of each grid: the first node at level -1, which AfterEditTab's
    ''' Subtotal calls with level -1 create. The summed columns are 5 for components, 6 for pipe, 5
    ''' for refrigerant and 3 for custom items. A grid with no grand-total row adds nothing. The sum
    ''' is shown using _priceFormat.
    ''' </summary>
    Private Sub GetTotal()
        Dim total As Decimal = 0

        '' Components
        For index As Integer = _componentsGrid.Rows.Fixed To _componentsGrid.Rows.Count - 1

            Dim dr As C1.Win.C1FlexGrid.Row = _componentsGrid.Rows(index)

            If dr.IsNode AndAlso dr.Node.Level = -1 Then
                total += Convert.ToDecimal(dr.Item(5))
                Exit For
            End If
        Next

        '' Pipe
        For index As Integer = _pipeGrid.Rows.Fixed To _pipeGrid.Rows.Count - 1
            Dim dr As C1.Win.C1FlexGrid.Row = _pipeGrid.Rows(index)
            If dr.IsNode AndAlso dr.Node.Level = -1 Then
                ' A pipe grand-total row with an empty cell is skipped, and the search carries on
                ' past it.
                If dr.Item(6) Is Nothing Then Continue For
                total += Convert.ToDecimal(dr.Item(6))
                Exit For
            End If
        Next

        '' Refrigerant Charge
        For index As Integer = _refrigerantGrid.Rows.Fixed To _refrigerantGrid.Rows.Count - 1

            Dim dr As C1.Win.C1FlexGrid.Row = _refrigerantGrid.Rows(index)

            If dr.IsNode AndAlso dr.Node.Level = -1 Then
                total += Convert.ToDecimal(dr.Item(5))
                Exit For
            End If
        Next

        '' Custom Items
        For index As Integer = _customGrid.Rows.Fixed To _customGrid.Rows.Count - 1

            Dim dr As C1.Win.C1FlexGrid.Row = _customGrid.Rows(index)

            If dr.IsNode AndAlso dr.Node.Level = -1 Then
                total += Convert.ToDecimal(dr.Item(3))
                Exit For
            End If
        Next

        _totalTextBox.Text = total.ToString(_priceFormat)

    End Sub

    ''' <summary>
    ''' Returns a new UnitPricingData carrying the requested keys and description, with prices
    ''' copied from the first entry in the list that matches. When nothing matches, both price
    ''' fields keep their default values. Entries without a master-data key are never considered.
    ''' The tubingSystemKey parameter defaults to 0.
    ''' </summary>
    Private Function GetPriceItem(ByVal priceList As List(Of UnitPricingData),
                                  ByVal objectTypeKey As UnitPriceObjectKeys,
                                  ByVal masterDataKey As String,
                                  ByVal description As String,
                                  Optional ByVal tubingSystemKey As Integer = Nothing) As UnitPricingData

        Dim uinitPricing As New UnitPricingData
        uinitPricing.masterDataKey = masterDataKey.ToString
        uinitPricing.objectKey = objectTypeKey
        uinitPricing.description = description
        uinitPricing.tubingSystemKey = tubingSystemKey

        For Each price As UnitPricingData In priceList
            If price.masterDataKey Is Nothing OrElse price.masterDataKey.Length = 0 Then
                Continue For
            End If

            ' With a tubing system key, entries from other tubing systems are skipped. The first
            ' entry with the same object key wins, whatever its master-data key. A same-system
            ' entry with a different object key still goes on to the checks below.
            If tubingSystemKey > 0 Then
                If price.tubingSystemKey <> tubingSystemKey Then
                    Continue For
                End If

                If price.objectKey = objectTypeKey Then
                    uinitPricing.price = price.price
                    uinitPricing.antiCorrosionPrice = price.antiCorrosionPrice
                    Exit For
                End If
            End If

            ' With a non-zero object key, both the object key and the master-data key must be
            ' equal. With an object key of 0, the match is by a non-empty, equal description
            ' instead.
            If objectTypeKey <> 0 Then
                If price.objectKey <> objectTypeKey OrElse price.masterDataKey <> masterDataKey Then
                    Continue For
                End If

                uinitPricing.price = price.price
                uinitPricing.antiCorrosionPrice = price.antiCorrosionPrice
                Exit For
            Else
                If Not String.IsNullOrEmpty(description) AndAlso description.Length > 0 AndAlso price.description = description Then

                    uinitPricing.price = price.price
                    uinitPricing.antiCorrosionPrice = price.antiCorrosionPrice
                    Exit For
                End If
            End If
        Next

        Return uinitPricing

    End Function

    ''' <summary>
    ''' Writes each pricing row's marked-up amount as quantity × price × factor. The factor is read
    ''' once, so every grid uses the same markup. The cells used are: components, columns 3 and 4
    ''' into 5; pipe, columns 5 and 4 into 6; refrigerant, columns 3 and 4 into 5; custom items,
    ''' columns 1 and 2 into 3. Node rows and rows without pricing user data are left alone.
    ''' </summary>
    Private Sub SetMarkUp()
        Dim markUp As Decimal = GetMarkUp()

        Dim dr As C1.Win.C1FlexGrid.Row = Nothing

        For index As Integer = _componentsGrid.Rows.Fixed To _componentsGrid.Rows.Count - 1
            dr = _componentsGrid.Rows(index)
            If Not dr.IsNode Then
                If _componentsGrid.GetUserData(index, 2) Is Nothing Then
                    Continue For
                End If

                dr.Item(5) = GetMarkUp(markUp, dr.Item(3), dr.Item(4))
            End If
        Next

        For index As Integer = _pipeGrid.Rows.Fixed To _pipeGrid.Rows.Count - 1
            dr = _pipeGrid.Rows(index)
            If Not dr.IsNode Then
                If _pipeGrid.GetUserData(index, 0) Is Nothing Then
                    Continue For
                End If
                dr.Item(6) = GetMarkUp(markUp, dr.Item(5), dr.Item(4))
            End If
        Next

        For index As Integer = _refrigerantGrid.Rows.Fixed To _refrigerantGrid.Rows.Count - 1
            dr = _refrigerantGrid.Rows(index)
            If Not dr.IsNode Then
                If _refrigerantGrid.GetUserData(index, 1) Is Nothing OrElse dr.Item(4) Is Nothing Then
                    Continue For
                End If

                dr.Item(5) = GetMarkUp(markUp, dr.Item(3), dr.Item(4))
            End If
        Next

        For index As Integer = _customGrid.Rows.Fixed To _customGrid.Rows.Count - 1
            dr = _customGrid.Rows(index)
            If Not dr.IsNode Then
                ' Custom rows with no quantity in column 1 are skipped, so they keep whatever
                ' amount they had.
                If _customGrid.GetUserData(index, 0) Is Nothing OrElse dr.Item(1) Is Nothing Then
                    Continue For
                End If
                dr.Item(3) = GetMarkUp(markUp, dr.Item(1), dr.Item(2))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns 0 when either cell is empty. Otherwise the product is rounded to _currencyDecimal
    ''' places. For example, quantity 3 and price 100 with factor 1.1 give 330; with 2 currency
    ''' decimals, 0.333 × 1 × 1.1 = 0.3663 becomes 0.37.
    ''' </summary>
    Private Function GetMarkUp(ByVal markUp As Decimal, ByVal amountValue As Object, ByVal priceValue As Object) As Decimal
        Dim retValue As Decimal = 0
        Dim price As Decimal = 0
        If amountValue Is Nothing OrElse priceValue Is Nothing Then
            Return 0
        End If
        Dim selectedAmountValue As Decimal = ConvertValue.ToDecimal(amountValue.ToString)
        price = ConvertValue.ToDecimal(priceValue.ToString)
        retValue = ConvertValue.Round((selectedAmountValue * price) * markUp, _currencyDecimal)

        Return retValue

    End Function

    ''' <summary>
    ''' Turns the markup percentage into a factor, so that 10 becomes 1.1 and 0 becomes 1. When the
    ''' box text is empty, the factor is 0, and every marked-up amount then becomes 0.
    ''' </summary>
    Private Function GetMarkUp() As Decimal
        Dim value As Decimal = 0
        If _markupNumericUpDown.Text.Length > 0 Then
            ' Adjusts DecimalPlaces to the typed text before reading the value, so typed
            ' fractional digits are kept when the value is read.
            SetMarkupDecimal()
            value = 1 + TextTools.GetNumValue(_markupNumericUpDown, False) / 100
        End If

        Return value

    End Function

    ''' <summary>
    ''' Sets DecimalPlaces to the count of typed fractional digits with trailing zeros removed,
    ''' capped at 8. For example, "12.500" has 3 fractional digits; the scan from the end drops two
    ''' zeros and stops at '5', giving 1 place. "12.000" gives 0 places.
    ''' </summary>
    Private Sub SetMarkupDecimal()
        Dim text As String = _markupNumericUpDown.Text
        Dim numericDecimalLen As Integer = CheckDecimalLength(text)
        If numericDecimalLen = 0 Then
            _markupNumericUpDown.DecimalPlaces = numericDecimalLen
            Exit Sub
        Else
            Dim realLen As Integer = numericDecimalLen
            ' The scan runs from the last character back to the first fractional digit and stops
            ' at the first non-zero digit.
            For i As Integer = text.Length - 1 To text.Length - numericDecimalLen Step -1
                If text.Substring(i, 1).Equals("0") Then
                    realLen -= 1
                    Continue For
                End If
                Exit For
            Next

            If realLen <= 8 Then
                _markupNumericUpDown.DecimalPlaces = realLen
                Exit Sub
            Else
                _markupNumericUpDown.DecimalPlaces = 8
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Counts the characters after the first decimal separator of the current culture. For example,
    ''' "12.5" gives 1 where the separator is "."; text with no separator gives 0.
    ''' </summary>
    Private Function CheckDecimalLength(ByVal text As String) As Integer
        Dim numberDecimalSeparator As String = System.Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim decimalNum As Integer = text.IndexOf(numberDecimalSeparator)

        If decimalNum = -1 Then
            Return 0
        Else
            Return text.Substring(decimalNum + 1).Length
        End If
    End Function

    ''' <summary>
    ''' Called with no grid, it refreshes all four grids; called with one grid, it refreshes only
    ''' that grid's subtotals. SetMarkUp always runs first for every grid, so the Subtotal sums read
    ''' fresh amounts, and GetTotal runs last, so it reads the rebuilt grand-total rows.
    ''' </summary>
    Private Sub AfterEditTab(Optional ByVal grid As C1FlexGrid = Nothing)

        SetMarkUp()

        If grid Is Nothing OrElse grid.Equals(_componentsGrid) Then
            _componentsGrid.Subtotal(AggregateEnum.Sum, -1, -1, 5, getString("D0088F0000"))
            ' Components also get level-0 subtotals grouped on column 1, with the group's value
            ' placed in the caption's {0}.
            _componentsGrid.Subtotal(AggregateEnum.Sum, 0, 1, 5, getString("D0020F0007") & " {0}")
        End If

        If grid Is Nothing OrElse grid.Equals(_pipeGrid) Then
            _pipeGrid.Subtotal(AggregateEnum.Sum, -1, -1, 6, getString("D0088F0000"))
        End If

        If grid Is Nothing OrElse grid.Equals(_refrigerantGrid) Then
            _refrigerantGrid.Subtotal(AggregateEnum.Sum, -1, -1, 5, getString("D0088F0000"))
        End If

        If grid Is Nothing OrElse grid.Equals(_customGrid) Then
            _customGrid.Subtotal(AggregateEnum.Sum, -1, -1, 3, getString("D0088F0000"))
        End If

        '' Total
        GetTotal()
    End Sub

    ''' <summary>
    ''' On Enter or Tab, moves the grid cursor one row down (or up with Shift) and keeps moving past
    ''' subtotal node rows, placing it in priceCol. It returns True once the cursor has moved at
    ''' all, so the caller can tell whether the key was used for row navigation.
    ''' </summary>
    Private Function IsFocusInNextRow(ByVal grid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal priceCol As Integer, ByVal [key] As Keys, ByVal isShift As Boolean) As Boolean
        Dim isFocusInNext As Boolean = False

        If key = Keys.Enter OrElse key = Keys.Tab Then
            Dim currentRow As Integer = grid.Row
            Dim currentCol As Integer = grid.Col
            If isShift Then
                Do
                    ' Movement stops at the first scrollable row going up and at the last row
                    ' going down, even when that row is a node.
                    If grid.Row > grid.Rows.Fixed Then
                        grid.Row = grid.Row - 1
                        grid.Col = priceCol
                        isFocusInNext = True
                    ElseIf grid.Row = grid.Rows.Fixed Then
                        Exit Do
                    End If
                Loop While grid.Rows(grid.Row).IsNode
            Else
                Do
                    If grid.Rows.Count > grid.Row + 1 Then
                        grid.Row = grid.Row + 1
                        grid.Col = priceCol
                        isFocusInNext = True
                    ElseIf grid.Row = grid.Rows.Count - 1 Then
                        Exit Do
                    End If
                Loop While grid.Rows(grid.Row).IsNode

            End If
        End If

        Return isFocusInNext

    End Function

    ''' <summary>
    ''' Accepts empty or whitespace text and any non-negative whole number. Text that is not an
    ''' integer, such as "abc" or "1.5", fails, and so does a negative number such as "-1".
    ''' </summary>
    Private Function CheckIsInteger(ByVal value As String) As Boolean
        Dim blContinue As Boolean = True
        If Not String.IsNullOrWhiteSpace(value) Then

            Dim valInt As Integer

            If Not Integer.TryParse(value, valInt) Then
                blContinue = False
            End If
            If valInt < 0 Then
                blContinue = False
            End If
        End If
        Return blContinue
    End Function

#End Region

End Class

