' Builds the quotation dialog's refrigerant line items and its user-editable custom items grid.
' GetRefrigerantItemDatas walks the editable tubing systems and picks each one's outdoor unit. For
' each system it records an initial-charge line, plus an additional-charge line when an R410
' charge option matches, grouped by system key. GetCustomItemDatas must fill _customItemDatas
' before LoadCustomItemsData renders those rows under a Sum subtotal. The add and remove buttons
' and cell edits change the rows, then call AfterEditTab to recompute.
Imports System.Math
Imports System.ComponentModel
Imports C1.Win.C1FlexGrid
Imports VALVIRIO.SystemDrawing.Model

Partial Public Class ProjectQuotationDialog
  Inherits DialogBase

  ' System Key - list of items for that system

  Private Sub GetRefrigerantItemDatas()
    ' A fresh dictionary on each call, so reloading replaces earlier items rather than appending
    ' to them.
    _refrigerantItemDatas = New Dictionary(Of Integer, List(Of RefrigerantItemValue))

    'get refrigerant item price
    Dim odu As FixedOutdoorUnit
    Dim additionalCharge As Double = 0
    Dim modelNumber As String = ""

    ' The R410 additional-charge options are filtered once here and then matched against each
    ' system's model number inside the loop.
    Dim options = New List(Of FixedIndoorUnit_Option)
    For Each option1 In FixedDatas.IndoorUnit_Options
      If option1.CategoryKey = FixedIndoorUnit_Option.Categories.R410_AdditionalCharge Then
        options.Add(option1)
      End If
    Next

    Dim accessoryItem As FixedIndoorUnit_Option = Nothing

    _componentsGrid.Rows.Count = _componentsGrid.Rows.Fixed

    For Each tubingSystem In _document.TubingSystems

      'Ignore items which has been Deleted from the document
      If Not tubingSystem.IsEditable Then
        Continue For
      End If

      Dim differentFromCombi As Boolean = False

      ' A custom system not flagged LC_DifferCombi takes the first branch below, and that branch
      ' wins even if the system is also large PAC.
      If tubingSystem.IsCustom AndAlso Not tubingSystem.LC_DifferCombi Then
        differentFromCombi = True
      End If

      Dim isLargePACTubingSystem As Boolean = tubingSystem.isLargePAC
      odu = tubingSystem.GetSystemOuMaster

      ' For large PAC systems, the PAC detail's outdoor unit replaces the master outdoor unit.
      If isLargePACTubingSystem Then
        odu = tubingSystem.LargePACDetail.OutdoorUnit
      End If


      ' Systems without an outdoor unit get no refrigerant lines at all.
      If odu IsNot Nothing Then

        ' Each branch picks the description and price object type: the set number with
        ' UnableToGetObjectType, the PAC model name with LargePAC, or the division name with
        ' OutdoorUnit.
        If differentFromCombi Then
          Dim setNo = tubingSystem.GetSetNumber
          AddRefrigerantItemList(tubingSystem.SystemName, getString("D0050F0034"), setNo, odu.InitialRefrigerant, GlobalModule.UnitPriceObjectKeys.UnableToGetObjectType, odu.key, tubingSystem.key)
        ElseIf isLargePACTubingSystem Then
          Dim setNo = tubingSystem.LargePACDetail.PACModelName
          AddRefrigerantItemList(tubingSystem.SystemName, getString("D0050F0034"), setNo, odu.InitialRefrigerant, GlobalModule.UnitPriceObjectKeys.LargePAC, odu.key, tubingSystem.key)
        Else
          AddRefrigerantItemList(tubingSystem.SystemName, odu.TypeName, odu.Division.DivisionName, odu.InitialRefrigerant, GlobalModule.UnitPriceObjectKeys.OutdoorUnit, odu.key, tubingSystem.key)
        End If

        additionalCharge = tubingSystem.AdditionalChargeAmount(False)
        modelNumber = ""
        ' Reset for each system so a match from a previous system is not carried over.
        accessoryItem = Nothing

        ' Custom systems take the refrigerant from LCDetailsJP, and others take it from the
        ' outdoor unit's division. If the detail is missing, modelNumber stays empty.
        If tubingSystem.IsCustom Then
          Dim detail = tubingSystem.LCDetailsJP

          If detail IsNot Nothing Then
            modelNumber = FixedDatas.Region_ModelEnums(detail.Refrigerant).SystemModelShort
          End If
        Else
          modelNumber = FixedDatas.Region_ModelEnums(odu.Division.RefrigerantType).SystemModelShort
        End If

        'get indoor of accessory item pricing keys
        For Each indoorOption In options
          ' The loop does not exit on a match, so if several options share a model number, the
          ' last one wins.
          If modelNumber.ToString.Equals(indoorOption.ModelNumber) Then
            accessoryItem = indoorOption
          End If
        Next

        If accessoryItem IsNot Nothing Then
          AddRefrigerantItemList(tubingSystem.SystemName, accessoryItem.TypeName, accessoryItem.ModelNumber, CDec(additionalCharge), GlobalModule.UnitPriceObjectKeys.IndoorUnitOption, accessoryItem.key, tubingSystem.key)
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Builds one refrigerant line and files it under systemKey. For example, two calls with
  ''' systemKey 5 give a single list of two entries, the initial charge followed by the additional
  ''' charge.
  ''' </summary>
  Private Sub AddRefrigerantItemList(ByVal systemName As String, ByVal type As String, ByVal description As String, ByVal amount As Decimal, ByVal objectKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, ByVal systemKey As Integer)
    Dim refrigerant As New RefrigerantItemValue
    ' Key holds the tubing system key, while the priced object's own key goes to GetPriceItem as a
    ' string.
    refrigerant.Key = systemKey
    refrigerant.System = systemName
    refrigerant.Type = type
    refrigerant.description = description
    refrigerant.Amount = _document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Weight, amount) ' in the unit its column names
    refrigerant.Item = GetPriceItem(_quotationData.UnitPricingDatas, objectKey, key.ToString, description, systemKey)
    ' The line price is copied from the pricing record that GetPriceItem returns.
    refrigerant.Price = refrigerant.Item.price

    If _refrigerantItemDatas.ContainsKey(systemKey) Then
      _refrigerantItemDatas(systemKey).Add(refrigerant)
    Else
      Dim refrigerantItems As New List(Of RefrigerantItemValue)
      refrigerantItems.Add(refrigerant)
      _refrigerantItemDatas.Add(systemKey, refrigerantItems)
    End If
  End Sub

  Private Sub CustomGrid_AfterEdit(sender As Object, e As RowColEventArgs) Handles _customGrid.AfterEdit
    AfterEditTab(_customGrid)
  End Sub

  ''' <summary>
  ''' Any exception while checking a Qty or Price edit is shown to the user and rejects the edit.
  ''' One example is a total text that Decimal.Parse cannot read.
  ''' </summary>
  Private Sub CustomGrid_ValidateEditt(ByVal sender As Object, ByVal e As ValidateEditEventArgs) Handles _customGrid.ValidateEdit
    Try
      If _customGrid.Col = CustomCols.Qty Then
        Dim markup As Decimal = GetMarkUp()
        Dim row As Row = _customGrid.Rows(_customGrid.Row)
        If Not row.IsNode AndAlso _customGrid.GetUserData(_customGrid.Row, PipeCols.PipeDiameter) IsNot Nothing AndAlso row(CustomCols.Qty) IsNot Nothing Then
          Dim newSum As Decimal = GetMarkUp(markup, _customGrid.Editor.Text, row(CustomCols.Price))
          Dim currSum As Decimal = GetMarkUp(markup, row(CustomCols.Qty), row(CustomCols.Price))
          newSum = Decimal.Parse(_totalTextBox.Text) - currSum + newSum
        End If
      ElseIf _customGrid.Col = CustomCols.Price Then
        Dim markup As Decimal = GetMarkUp()
        Dim row As Row = _customGrid.Rows(_customGrid.Row)
        If Not row.IsNode AndAlso _customGrid.GetUserData(_customGrid.Row, PipeCols.PipeDiameter) IsNot Nothing AndAlso row(CustomCols.Qty) IsNot Nothing Then
          Dim newSum As Decimal = GetMarkUp(markup, row(CustomCols.Qty), _customGrid.Editor.Text)
          Dim currSum As Decimal = GetMarkUp(markup, row(CustomCols.Qty), row(CustomCols.Price))
          newSum = Decimal.Parse(_totalTextBox.Text) - currSum + newSum
        End If
      End If
    Catch ex As Exception
      MessageBox.Show(ex.Message)
      e.Cancel = True
    End Try
  End Sub

#Region "Custom Items"

  ''' <summary>
  ''' Column indices of _customGrid, used both for cell access and for user data slots.
  ''' </summary>
  Private Enum CustomCols
    Description = 0
    Qty = 1
    Price = 2
    Total = 3
  End Enum

  Public Structure CustomItemsValue
    Public Description As String
    Public quantity As Integer
    Public Price As Decimal
    Public Item As UnitPricingData
  End Structure

  ''' <summary>
  ''' Appends a zeroed row whose Description cell carries a new UnitPricingData with objectKey 0 as
  ''' the row's pricing record.
  ''' </summary>
  Private Sub AddButton_Click(sender As Object, e As EventArgs) Handles _addButton.Click

    Dim priceData As New UnitPricingData
    priceData.objectKey = 0

    _customGrid.Rows.Add()
    ' Rows.Add appends at the end, so the new row is Count - 1, below the subtotal row.
    Dim rowIndex As Integer = _customGrid.Rows.Count - 1
    _customGrid(rowIndex, CustomCols.Description) = ""
    _customGrid(rowIndex, CustomCols.Qty) = 0
    _customGrid(rowIndex, CustomCols.Price) = 0D
    _customGrid(rowIndex, CustomCols.Total) = 0D

    _customGrid.SetUserData(rowIndex, CustomCols.Description, priceData)
  End Sub

  Private Sub RemoveSelectedItemButton_Click(sender As Object, e As EventArgs) Handles _removeSelectedItemButton.Click
    Dim row = _customGrid.Rows(_customGrid.Row)

    ' For example, with one fixed row the limit is 3, so removal stops when one item row and the
    ' subtotal remain.
    Dim contraints As Integer = _customGrid.Rows.Fixed + 1 + 1 'header + subtotal

    ' Subtotal rows are nodes, so the grand total row can never be removed here.
    If Not row.IsNode AndAlso _customGrid.Rows.Count <> contraints Then
      _customGrid.Rows.Remove(row.Index)
      AfterEditTab(_customGrid)
    End If
  End Sub

  ''' <summary>
  ''' Custom items are pricing records with no object type, an empty master key and a non-empty
  ''' description.
  ''' </summary>
  Private Sub GetCustomItemDatas()
    Dim customItems As New List(Of UnitPricingData)
    _customItemDatas = New List(Of CustomItemsValue)

    For Each priceData In _quotationData.UnitPricingDatas
      If priceData.objectKey = GlobalModule.UnitPriceObjectKeys.UnableToGetObjectType AndAlso priceData.masterDataKey.Equals("") AndAlso priceData.description.Length > 0 Then
        AddCustomItemList(priceData)
      End If
    Next
  End Sub

  Private Sub LoadCustomItemsData()
    ' Cuts the grid back to its fixed header rows before refilling.
    _customGrid.Rows.Count = _customGrid.Rows.Fixed

    _customGrid.Cols(CustomCols.Price).DataType = GetType(System.Decimal)
    _customGrid.Cols(CustomCols.Total).DataType = GetType(System.Decimal)

    _customGrid.Cols(CustomCols.Description).AllowEditing = True
    _customGrid.Cols(CustomCols.Qty).AllowEditing = True

    For Each customItemData In _customItemDatas
      Dim row As Row = _customGrid.Rows.Add()
      row(CustomCols.Description) = customItemData.Description
      row(CustomCols.Qty) = customItemData.quantity
      row(CustomCols.Price) = customItemData.Price
      ' For example, a quantity of 3 at 12.50 shows a total of 37.50.
      row(CustomCols.Total) = customItemData.quantity * customItemData.Price

      _customGrid.SetUserData(row.Index, CustomCols.Description, customItemData.Item)
    Next

    'Placeholder blank cell and price if None added by user
    If _customItemDatas.Count = 0 Then
      Dim priceData As New UnitPricingData
      priceData.objectKey = 0
      priceData.masterDataKey = ""

      _customGrid.Rows.Add()
      Dim rowIndex As Integer = _customGrid.Rows.Count - 1
      _customGrid(rowIndex, CustomCols.Description) = ""
      _customGrid(rowIndex, CustomCols.Qty) = 0
      _customGrid(rowIndex, CustomCols.Price) = 0D
      _customGrid(rowIndex, CustomCols.Total) = 0D
      _customGrid.SetUserData(rowIndex, CustomCols.Description, priceData)
    End If

    _customGrid.Subtotal(AggregateEnum.Sum, -1, -1, CustomCols.Total, getString("D0088F0000"))

    _customGrid(_customGrid.Rows.Fixed, CustomCols.Description) = getString("D0088F0000")

    _customGrid.AutoSizeCols()

    ' Widens Price by 50 pixels after auto-sizing.
    With _customGrid.Cols(CustomCols.Price)
      .Width += 50
    End With

    Dim totalWidth As Integer = 0
    For i As Integer = 0 To _customGrid.Cols.Count - 1 Step 1
      totalWidth += _customGrid.Cols(i).Width
    Next

    ' The space left is the grid width minus the scroll bar and all column widths.
    Dim remainingSpace As Integer = _customGrid.Width - _scrollBarWidth - totalWidth

    If remainingSpace > 0 Then
      ' The space is split between Description and Total, less 3 each. For example, 183 gives
      ' floor(91.5) - 3 = 88 to each. A value of 5 gives -1 and narrows both by one pixel.
      Dim numToIcrease As Integer = CInt(Math.Floor(remainingSpace / 2) - 3)
      _customGrid.Cols(CustomCols.Description).Width += numToIcrease
      _customGrid.Cols(CustomCols.Total).Width += numToIcrease
    End If
  End Sub

  ''' <summary>
  ''' Copies the display fields from the pricing record and keeps the record itself in Item.
  ''' </summary>
  Private Sub AddCustomItemList(ByVal priceData As UnitPricingData)
    Dim customItemData As New CustomItemsValue
    customItemData.Description = priceData.description
    customItemData.quantity = priceData.quantity
    customItemData.Price = priceData.price
    customItemData.Item = priceData

    _customItemDatas.Add(customItemData)
  End Sub

#End Region

#Region "Componets"
  ''' <summary>
  ''' One priced component line. Its fields match the ComponentsCols columns.
  ''' </summary>
  Public Structure ComponetsItemValue
    Public Type As String
    Public description As String
    Public Model As String
    Public quantity As Integer
    Public price As Decimal
    Public Item As UnitPricingData
  End Structure
  Private Enum ComponentsCols
    Description = 0
    Type = 1
    Model = 2
    Qty = 3
    Price = 4
    Total = 5
  End Enum
#End Region

#Region "Refrigerant"

  ''' <summary>
  ''' One refrigerant line for a system. Key is the tubing system key used for grouping.
  ''' </summary>
  Public Structure RefrigerantItemValue
    Public System As String
    Public Type As String
    Public description As String
    Public Amount As Decimal
    Public Price As Decimal
    Public Key As Integer
    Public Item As UnitPricingData
  End Structure

  ''' <summary>
  ''' Column indices of the refrigerant grid. Price per kg sits before the line price.
  ''' </summary>
  Private Enum RefrigerantCols
    System = 0
    Type = 1
    Description = 2
    Amount = 3
    PricePerKg = 4
    Price = 5
  End Enum

#End Region

#Region "Pipe"

  ''' <summary>
  ''' Per-diameter pipe totals for gas, liquid and discharge, with their price record.
  ''' </summary>
  Public Structure PipeItemValue
    Public PipeDiameter As Decimal
    Public GasTotal As Decimal
    Public LiquidTotal As Decimal
    Public DisChargeTotal As Decimal
    Public Price As Decimal
    Public Item As UnitPricingData
  End Structure

  ''' <summary>
  ''' Column indices of the pipe grid. Index 0, the diameter, also holds the row's user data.
  ''' </summary>
  Private Enum PipeCols
    PipeDiameter = 0
    GasTotal = 1
    LiquidTotal = 2
    DischargeTotal = 3
    TotalPipe = 4
    PricePerMeter = 5
    Price = 6
  End Enum

#End Region
End Class
