' Builds the data behind the quotation dialog's component, pipe and refrigerant grids, and fills
' the pipe and refrigerant grids with quantities, unit prices, line totals and a grand total row.
' GetPipeItemDatas must run before LoadPipeData: it rebuilds _pipeItemData by walking every tubing
' system in the document. Each tube goes through AddPipeItemList, which converts its length to the
' display unit and sums it per diameter, and CreatePipeItem prices each new diameter once.
' LoadRefrigerantData reads _refrigerantItemDatas as it already stands. Both grids share handlers
' that pass the grid and its editable price column to AfterEditTab and IsFocusInNextRow.
Imports VALVIRIO.SystemDrawing.Model
Imports MultiLanguageUtility
Imports C1.Win.C1FlexGrid

Partial Class ProjectQuotationDialog
    Inherits DialogBase

    '栏位宽度

#Region "Components"

    ''' <summary>
    ''' Entries are keyed by model string, so a repeated model only adds to the quantity: calls with
    ''' quantity 2 and then 3 for one model leave one entry with 5. Description, type and price stay
    ''' as set by the first call, and the price lookup happens only then.
    ''' </summary>
    Private Sub AddComponentItemList(ByVal type As String, ByVal model As String, description As String, ByVal objectKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, Optional quantity As Integer = 1)
        Dim item As ComponetsItemValue
        If _componentsItemDatas.ContainsKey(model) Then
            item = _componentsItemDatas(model)
            item.quantity += quantity
            ' Writing the item back keeps the new quantity even when ComponetsItemValue is a
            ' structure, since the dictionary would then hand out a copy.
            _componentsItemDatas(model) = item
        Else
            item = New ComponetsItemValue
            item.Model = model
            item.quantity = quantity
            item.description = description
            item.Type = type
            item.Item = GetPriceItem(_quotationData.UnitPricingDatas, objectKey, key.ToString(), description, 0)
            ' Only these three kinds can have an anti-corrosion variant: the anti-corrosion price
            ' is used when the model string equals the anti-corrosion name of the unit found under
            ' this key. Otherwise, or when the key is not in the fixed data, the plain unit price
            ' is used.
            If LC_QuotationDialog.IsInclude(objectKey, GlobalModule.UnitPriceObjectKeys.OutdoorUnit,
                       GlobalModule.UnitPriceObjectKeys.LCDetail_JP,
                       GlobalModule.UnitPriceObjectKeys.LargePACDetail) Then
                Select Case objectKey
                    Case GlobalModule.UnitPriceObjectKeys.OutdoorUnit
                        '柜机仅有腐蚀价格增加
                        If FixedDatas.OutdoorUnits.Contains(key) Then
                            If FixedDatas.OutdoorUnits(key).AntiCorrosionName = model Then
                                item.price = item.Item.antiCorrosionPrice
                            Else
                                item.price = item.Item.price
                            End If
                        Else
                            '柜机价格等于单价
                            item.price = item.Item.price
                        End If
                    Case GlobalModule.UnitPriceObjectKeys.LCDetail_JP
                        If FixedDatas.LCDetails_JP.Contains(key) Then
                            ' For LC and large PAC details, the anti-corrosion name is read from
                            ' the nested outdoor unit.
                            If FixedDatas.LCDetails_JP(key).OutdoorUnit.AntiCorrosionName = model Then
                                item.price = item.Item.antiCorrosionPrice
                            Else
                                item.price = item.Item.price
                            End If
                        Else
                            '柜机价格等于单价
                            item.price = item.Item.price
                        End If
                    Case GlobalModule.UnitPriceObjectKeys.LargePACDetail
                        If FixedDatas.LargePACDetails.Contains(key) Then
                            If FixedDatas.LargePACDetails(key).OutdoorUnit.AntiCorrosionName = model Then
                                item.price = item.Item.antiCorrosionPrice
                            Else
                                item.price = item.Item.price
                            End If
                        Else
                            '柜机价格等于单价
                            item.price = item.Item.price
                        End If
                End Select
            Else
                item.price = item.Item.price
            End If
            _componentsItemDatas.Add(item.Model, item)
        End If
    End Sub

#End Region

#Region "Pipes"

    Private Sub PipeGrid_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _pipeGrid.AfterEdit
        AfterEditTab(_pipeGrid)
    End Sub

    ''' <summary>
    ''' Column 5 is the editable unit price, and column 4 the total length. The markup of the edited
    ''' text and of the old price are worked out against the running total in _totalTextBox. Any
    ''' exception there, such as Decimal.Parse failing on the total box text, is shown and cancels
    ''' the edit, so the cell keeps its old value.
    ''' </summary>
    Private Sub PipeGrid_ValidateEditt(sender As Object, e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles _pipeGrid.ValidateEdit
        Try
            If _pipeGrid.Col = 5 Then
                Dim newMarkup = GetMarkUp()
                With _pipeGrid.Rows(_pipeGrid.Row)
                    ' Subtotal node rows and rows without a price item in user data column 0 are
                    ' not checked; LoadPipeData sets that user data.
                    If Not .IsNode AndAlso _pipeGrid.GetUserData(_pipeGrid.Row, 0) IsNot Nothing Then
                        Dim currentPrice = GetMarkUp(newMarkup, .Item(4), _pipeGrid.Editor.Text)
                        Dim minusPrice = GetMarkUp(newMarkup, .Item(4), .Item(5))
                        Dim total = Decimal.Add(Decimal.Subtract(Decimal.Parse(_totalTextBox.Text), minusPrice), currentPrice)
                    End If
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            e.Cancel = True
        End Try
    End Sub

    Private Sub PipeGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles _pipeGrid.KeyDown
        ' Column 5 is passed as the editable column; setting Handled stops the grid's own handling
        ' of the key when IsFocusInNextRow takes it.
        e.Handled = IsFocusInNextRow(_pipeGrid, 5, e.KeyCode, e.Shift)
    End Sub

    Private Sub PipeGrid_KeyDownEdit(sender As Object, e As KeyEditEventArgs) Handles _pipeGrid.KeyDownEdit
        e.Handled = IsFocusInNextRow(_pipeGrid, 5, e.KeyCode, e.Shift)
    End Sub

    Private Sub LoadPipeData()
        ' Removes all data and subtotal rows but keeps the fixed header rows.
        _pipeGrid.Rows.Count = _pipeGrid.Rows.Fixed

        Dim item As PipeItemValue
        For Each pipesize As Decimal In _pipeItemData.Keys
            item = _pipeItemData(pipesize)
            ' Diameters that CreatePipeItem could not match to Piping_Diameters keep no diameter
            ' and are left out here, though their lengths were still summed.
            If item.PipeDiameter <> 0 Then
                With _pipeGrid.Rows.Add
                    .Item(0) = FixedDatas.GetPipeDiameterText(_document, item.PipeDiameter, False)
                    .Item(1) = item.GasTotal
                    .Item(2) = item.LiquidTotal
                    .Item(3) = item.DisChargeTotal
                    ' Column 4 is the length over all three uses, and column 6 is that length
                    ' times the unit price: gas 12, liquid 8, discharge 0 at price 5 gives 20 and
                    ' 100.
                    .Item(4) = item.GasTotal + item.LiquidTotal + item.DisChargeTotal
                    .Item(5) = item.price
                    .Item(6) = item.price * (item.GasTotal + item.LiquidTotal + item.DisChargeTotal)
                    Dim tag = item.Item
                    ' The price item in user data column 0 marks a priced row for
                    ' PipeGrid_ValidateEditt.
                    _pipeGrid.SetUserData(.Index, 0, tag)
                End With
            End If
        Next

        _pipeGrid.ShowSortPosition = ShowSortPositionEnum.None
        ' Rows are sorted on the diameter text before the totals are added.
        _pipeGrid.Sort(SortFlags.Ascending, 0)
        _pipeGrid.Tree.Column = 0
        _pipeGrid.Tree.Style = TreeStyleFlags.Complete
        _pipeGrid.Subtotal(AggregateEnum.Clear) ' remove existing totals
        ' Group -1 means a grand total rather than per-group subtotals; the five Sum calls total
        ' columns 6, 1, 2, 3 and 4 under the same localized caption.
        _pipeGrid.Subtotal(AggregateEnum.Sum, -1, -1, 6, getString("D0088F0000"))
        _pipeGrid.Subtotal(AggregateEnum.Sum, -1, -1, 1, getString("D0088F0000"))
        _pipeGrid.Subtotal(AggregateEnum.Sum, -1, -1, 2, getString("D0088F0000"))
        _pipeGrid.Subtotal(AggregateEnum.Sum, -1, -1, 3, getString("D0088F0000"))
        _pipeGrid.Subtotal(AggregateEnum.Sum, -1, -1, 4, getString("D0088F0000"))

        _pipeGrid.AutoSizeCols()

        '计算所有栏位的宽度
        Dim flexTotalWidth As Integer = 0
        For i = 0 To _pipeGrid.Cols.Count - 1
            flexTotalWidth += _pipeGrid.Cols(i).Width
        Next
        ' Free width is the grid width left after the scrollbar and all auto-sized columns.
        Dim flexFreeWidth As Integer = _pipeGrid.Width - _scrollBarWidth - flexTotalWidth

        If flexFreeWidth > 0 Then
            ' Half the free width, less 3, goes to each of the price and amount columns: a grid of
            ' 800 with scrollbar 20 and columns totalling 600 leaves 180, so each column gains 87.
            Dim avgGridWidth As Integer = CInt(Math.Floor(flexFreeWidth / 2)) - 3
            _pipeGrid.Cols(5).Width += avgGridWidth
            _pipeGrid.Cols(6).Width += avgGridWidth
        End If

    End Sub

    ''' <summary>
    ''' Starts from an empty dictionary on each call. It gathers outdoor connection tubes, large PAC
    ''' unit tubes for each position up to Thrid, main and vertical tubes, flex-air inner tubes and
    ''' DX detail tubes of the indoor units.
    ''' </summary>
    Private Sub GetPipeItemDatas()
        _pipeItemData = New Dictionary(Of Decimal, PipeItemValue)()
        For Each tubing As TubingSystem In _document.TubingSystems
            If tubing.OuConnectTubes IsNot Nothing Then
                For Each pipeTube As Tube In tubing.OuConnectTubes
                    AddPipeItemList(pipeTube.GetPipeSize.Gaz, pipeTube.GetPipeSize.Liquid, pipeTube.GetPipeSize.Discharge, pipeTube.Length)
                Next
            End If
            '计算室外机UXR的配管
            If tubing.isLargePAC Then
                For pos As LargePACSysPos = 0 To LargePACSysPos.Thrid
                    For Each pipeTube As Tube In tubing.LargePACUnits(pos).OuTubes
                        AddPipeItemList(pipeTube.GetPipeSize.Gaz, pipeTube.GetPipeSize.Liquid, pipeTube.GetPipeSize.Discharge, pipeTube.Length)
                    Next
                Next
            End If
            If tubing.Tubes IsNot Nothing Then
                For Each pipeTube As Tube In tubing.Tubes
                    AddPipeItemList(pipeTube.GetPipeSize.Gaz, pipeTube.GetPipeSize.Liquid, pipeTube.GetPipeSize.Discharge, pipeTube.Length)
                Next
            End If

            If tubing.VerticalTubes IsNot Nothing Then
                For Each pipeTube As Tube In tubing.VerticalTubes
                    AddPipeItemList(pipeTube.GetPipeSize.Gaz, pipeTube.GetPipeSize.Liquid, pipeTube.GetPipeSize.Discharge, pipeTube.Length)
                Next
            End If
            '如果天花机带风管,则除气管外的液管 和配管的Length全加到配管中
            For Each indoor As IndoorUnit In tubing.IndoorUnits
                If indoor.IsFlexAirStand Then
                    For Each tube As IndoorUnit.FlexAirTube In indoor.FlexAirInnerTubes.Values
                        ' Flex-air tubes carry no discharge line, so 0 is passed, which
                        ' AddPipeItemList treats as having none.
                        AddPipeItemList(tube.SuctionSize, tube.LiquidSize, 0, tube.Length)
                    Next
                End If
            Next
            For Each indoor As IndoorUnit In tubing.IndoorUnits
                ' SetDxInnerTubes is called on each indoor unit before its DxDetailTubes are read.
                indoor.SetDxInnerTubes(False, 0)
                For Each tube As IndoorUnit.DxInnerTube In indoor.DxDetailTubes.Values
                    ' Zero-length DX tubes add nothing and are skipped.
                    If tube.Length > 0 Then
                        AddPipeItemList(tube.SuctionSize, tube.LiquidSize, tube.DischargeSize, tube.Length)
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' One tube adds its length to each of its gas, liquid and discharge diameters: gas 15.88 and
    ''' liquid 9.52 at length 10 adds 10 to GasTotal of the 15.88 entry and to LiquidTotal of the
    ''' 9.52 entry. A size used as gas in one tube and as liquid in another shares one entry, in
    ''' different columns.
    ''' </summary>
    Private Sub AddPipeItemList(ByVal gasDiameter As Decimal, ByVal liquidDiameter As Decimal, ByVal dischargeDiameter As Decimal, length As Decimal)
        length = _document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Length, length) ' in the unit the columns name

        If Not _pipeItemData.ContainsKey(gasDiameter) Then
            _pipeItemData.Add(gasDiameter, CreatePipeItem(gasDiameter))
        End If
        If Not _pipeItemData.ContainsKey(liquidDiameter) Then
            _pipeItemData.Add(liquidDiameter, CreatePipeItem(liquidDiameter))
        End If
        ' A discharge diameter of 0 means the tube has no discharge line, so no entry is made for
        ' it.
        If dischargeDiameter <> 0 Then
            If Not _pipeItemData.ContainsKey(dischargeDiameter) Then
                _pipeItemData.Add(dischargeDiameter, CreatePipeItem(dischargeDiameter))
            End If
        End If

        ' Each total is read, increased and written back into the dictionary.
        Dim item As PipeItemValue = _pipeItemData.Item(gasDiameter)
        item.GasTotal += length
        _pipeItemData(gasDiameter) = item
        item = _pipeItemData.Item(liquidDiameter)
        item.LiquidTotal += length
        _pipeItemData(liquidDiameter) = item
        If dischargeDiameter <> 0 Then
            item = _pipeItemData.Item(dischargeDiameter)
            item.DisChargeTotal += length
            _pipeItemData(dischargeDiameter) = item
        End If

    End Sub

    ''' <summary>
    ''' Finds the first Piping_Diameters entry whose Diameter equals the value exactly, as Decimal.
    ''' When none matches, the value is returned as constructed, with no diameter, totals or price
    ''' item set by this method.
    ''' </summary>
    Private Function CreatePipeItem(ByVal diameter As Decimal) As PipeItemValue
        Dim value As New PipeItemValue
        Dim valid As Boolean = False
        Dim diameterKey As Integer = 0
        For Each _key As Integer In FixedDatas.Piping_Diameters.Keys
            If FixedDatas.Piping_Diameters(_key).Diameter = diameter Then
                diameterKey = _key
                valid = True
                Exit For
            End If
        Next
        If valid Then
            value.PipeDiameter = diameter
            value.GasTotal = 0
            value.LiquidTotal = 0
            value.DisChargeTotal = 0
            ' The price is looked up by the diameter key as text, with no fallback description.
            value.Item = GetPriceItem(_quotationData.UnitPricingDatas, GlobalModule.UnitPriceObjectKeys.Piping_Diameters, diameterKey.ToString(), Nothing, 0)
            value.price = value.Item.price
        End If
        Return value
    End Function

#End Region

#Region "Refrigerant"

    Private Sub RefrigerantGrid_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles _refrigerantGrid.AfterEdit
        AfterEditTab(_refrigerantGrid)
    End Sub

    ''' <summary>
    ''' Column 4 is the editable unit price and column 3 the amount. Rows need a price item in user
    ''' data column 1 and a price cell, so each group's unpriced first row and the total row are not
    ''' checked. A failed calculation shows the message and cancels the edit.
    ''' </summary>
    Private Sub RefrigerantGrid_ValidateEditt(sender As Object, e As C1.Win.C1FlexGrid.ValidateEditEventArgs) Handles _refrigerantGrid.ValidateEdit
        Try
            If _refrigerantGrid.Col = 4 Then
                Dim newMarkup = GetMarkUp()
                With _refrigerantGrid.Rows(_refrigerantGrid.Row)
                    If Not .IsNode AndAlso (_refrigerantGrid.GetUserData(_refrigerantGrid.Row, 1) IsNot Nothing AndAlso .Item(4) IsNot Nothing) Then
                        Dim currentPrice = GetMarkUp(newMarkup, .Item(3), _refrigerantGrid.Editor.Text)
                        Dim minusPrice = GetMarkUp(newMarkup, .Item(3), .Item(4))
                        Dim total = Decimal.Add(Decimal.Subtract(Decimal.Parse(_totalTextBox.Text), minusPrice), currentPrice)
                    End If
                End With
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            e.Cancel = True
        End Try
    End Sub

    Private Sub RefrigerantGrid_KeyDown(sender As Object, e As KeyEventArgs) Handles _refrigerantGrid.KeyDown
        ' Column 4 is passed as the editable column for IsFocusInNextRow.
        e.Handled = IsFocusInNextRow(_refrigerantGrid, 4, e.KeyCode, e.Shift)
    End Sub

    Private Sub RefrigerantGrid_KeyDownEdit(sender As Object, e As KeyEditEventArgs) Handles _refrigerantGrid.KeyDownEdit
        e.Handled = IsFocusInNextRow(_refrigerantGrid, 4, e.KeyCode, e.Shift)
    End Sub

    Private Sub LoadRefrigerantData()
        Dim datas As New List(Of RefrigerantItemValue)()
        _refrigerantGrid.Rows.Count = _refrigerantGrid.Rows.Fixed

        ' Each key maps to a list whose first entry shows only system, type, description and
        ' amount, heading the group. Later entries also get the price and amount times price: a
        ' list of 3 gives one unpriced row and two priced ones.
        For Each key As Integer In _refrigerantItemDatas.Keys
            datas = _refrigerantItemDatas(key)
            For i = 0 To datas.Count - 1
                Dim item As RefrigerantItemValue = datas(i)
                With _refrigerantGrid.Rows.Add
                    .Item(0) = item.System
                    .Item(1) = item.Type
                    .Item(2) = item.description
                    .Item(3) = item.Amount
                    ' User data column 0 holds the item key and column 1 its price item, which
                    ' RefrigerantGrid_ValidateEditt looks for.
                    _refrigerantGrid.SetUserData(.Index, 0, item.Key)
                    _refrigerantGrid.SetUserData(.Index, 1, item.Item)
                    If i <> 0 Then
                        .Item(4) = item.Price
                        .Item(5) = item.Amount * item.Price
                    End If
                End With
            Next
        Next

        ' Totals and column sizing are done only when at least one data row was added.
        If _refrigerantGrid.Rows.Count <> _refrigerantGrid.Rows.Fixed Then
            _refrigerantGrid.Subtotal(AggregateEnum.Sum, -1, -1, 5, getString("D0088F0000"))

            ' The caption is written into column 0 of the first row below the header, which holds
            ' the total row when Subtotal places totals above the data.
            _refrigerantGrid(_refrigerantGrid.Rows.Fixed, 0) = getString("D0088F0000")
            _refrigerantGrid.AutoSizeCols()
            ' The price and amount columns are widened, by 50 and by _maxMarkupValue, before the
            ' free width is measured. Any width left over is then split between the system and
            ' description columns.
            _refrigerantGrid.Cols(4).Width += 50
            _refrigerantGrid.Cols(5).Width += _maxMarkupValue

            '计算所有栏位的宽度
            Dim flexTotalWidth As Integer = 0
            For i = 0 To _refrigerantGrid.Cols.Count - 1
                flexTotalWidth += _refrigerantGrid.Cols(i).Width
            Next
            Dim flexFreeWidth As Integer = _refrigerantGrid.Width - _scrollBarWidth - flexTotalWidth

            If flexFreeWidth > 0 Then
                Dim avgGridWidth As Integer = CInt(Math.Floor(flexFreeWidth / 2)) - 3
                _refrigerantGrid.Cols(0).Width += avgGridWidth
                _refrigerantGrid.Cols(2).Width += avgGridWidth
            End If
        End If
    End Sub

#End Region

End Class
