' Builds one report worksheet that lists the equipment, piping lengths, refrigerant charge
' amounts, custom price items, grand total and outdoor design temperatures of every tubing system
' in the document that passes IsOutputTS. Each pass first runs getValues, which rebuilds the
' OutputValues collections from the document and merges repeated models into single rows with
' summed quantities. It then calls InitializeSheet and one update method per block in a fixed
' order. The same pass serves two modes: in PageCnt mode the update methods only reserve rows
' through GetDetailOffsets so the base class can count pages, while in Output mode they also write
' cell text and add each priced row to TotalPrice. Prices come from the quotation's unit pricing
' data via GetPrice and GetTSPrice and are scaled by the markup in GetMarkupTotal. When
' IsShowPrice is off, no price is written and no total row is reserved.
Imports VALVIRIO.SystemDrawing.Model

Imports ExcelCreator6
Imports Belnedex.ExBook.EC
Imports VALVIRIO.SystemDrawing.Model.RootConstants
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

''' <summary>
''' Report sheet whose cells are addressed through the Ckey and TitleCkey enums, which exSheet
''' resolves to template columns and rows; everything written below is placed relative to those
''' anchor cells plus a per-row offset.
''' </summary>
Public Class ReportSheetOf_05
    Inherits ReportSheet
    ''' <summary>
    ''' Selects between two layouts of the refrigerant block: a wide description cell, or a narrower
    ''' description plus a separate remarks column. setLayout, setSheetTitle and
    ''' updateTotalRefrigerantChargeAmount all read it, so one pass must see a single value or the
    ''' merged cells and the written remarks will not line up.
    ''' </summary>
    Private outputRefRemarks As Boolean = False
    Private isShowPriceValue As Boolean
    Private isShowOutdoorUnitsCombinedValue As Boolean

    ''' <summary>
    ''' All data collected by getValues for one pass; it is rebuilt from scratch at the start of
    ''' every pass, so values from an earlier page-count pass never leak into the output pass.
    ''' </summary>
    Structure OutputValues
        Dim ProjectName As String
        ''' <summary>
        ''' Feeds only the outdoor-unit share of TotalPrice, kept apart from OuList because
        ''' individually listed outdoor units print without a price while their set price must still
        ''' be counted once per set.
        ''' </summary>
        Dim OuForTotalList As Dictionary(Of String, ItemValue)
        ''' <summary>
        ''' Outdoor-unit rows keyed by model text; this dictionary and the other ItemValue
        ''' dictionaries below merge a repeated model into one row whose quantity is the sum of its
        ''' occurrences.
        ''' </summary>
        Dim OuList As Dictionary(Of String, ItemValue)
        Dim IuList As Dictionary(Of String, ItemValue)
        Dim DxList As Dictionary(Of String, ItemValue)
        Dim VentiList As Dictionary(Of String, ItemValue)
        Dim ErvList As Dictionary(Of String, ItemValue)
        Dim YjList As Dictionary(Of String, ItemValue)
        Dim MfsList As Dictionary(Of String, ItemValue)
        Dim LdIFList As Dictionary(Of String, ItemValue)
        Dim AcList As Dictionary(Of String, ItemValue)
        Dim CcdList As Dictionary(Of String, ItemValue)
        ''' <summary>
        ''' Keyed by pipe diameter, so one row collects every tube of that diameter whether it was
        ''' used on the gas, liquid or discharge side; updatePipingLength prints the rows in
        ''' ascending diameter order.
        ''' </summary>
        Dim PlList As Dictionary(Of Decimal, PipingLengthItemValue)
        ''' <summary>
        ''' Refrigerant charge rows for every system not using R32, including all large-PAC rows;
        ''' TotalAmount is the summed charge printed on this block's total row.
        ''' </summary>
        Dim TrcaList As List(Of TotalRefrigerantChargeAmountItemValue)
        Dim TotalAmount As Double
        ''' <summary>
        ''' Refrigerant charge rows for R32 systems, printed as a second block under its own
        ''' caption, with TotalAmountR32 as that block's total.
        ''' </summary>
        Dim TrcaListR32 As List(Of TotalRefrigerantChargeAmountItemValue)
        Dim TotalAmountR32 As Double
        ''' <summary>
        ''' Custom price items keyed 1, 2, 3 and so on in the order they were added; unlike the
        ''' other lists these are never merged.
        ''' </summary>
        Dim CustList As Dictionary(Of Integer, CustomItemValue)
        ''' <summary>
        ''' Grand total of all marked-up row prices; it starts at zero in getValues and grows only
        ''' while the update methods run in Output mode with prices shown.
        ''' </summary>
        Dim TotalPrice As Decimal
        Dim OdtList As Dictionary(Of String, OutdoorDesignTemperatureItemValue)
    End Structure

    ''' <summary>
    ''' One sheet row for a counted item. unitPrice is the price before markup, isPriceOut decides
    ''' whether an outdoor-unit row prints a price, and stringSortValue and sortValue set the row
    ''' order in the blocks that sort.
    ''' </summary>
    Structure ItemValue
        Dim model As String
        Dim quantity As Integer
        Dim unitPrice As Decimal
        Dim isPriceOut As Boolean
        Dim description As String
        Dim stringSortValue As String
        Dim sortValue As Decimal
    End Structure

    Structure CustomItemValue
        Dim description As String
        Dim quantity As Decimal
        Dim unitPrice As Decimal
    End Structure

    ''' <summary>
    ''' totalLength is the sum of gasSide, dischargeSide and liquidSize for one diameter, and the
    ''' price is computed from totalLength.
    ''' </summary>
    Structure PipingLengthItemValue
        Dim pipeDiameter As String
        Dim totalLength As Decimal
        Dim unitPrice As Decimal
        Dim gasSide As Decimal
        Dim dischargeSide As Decimal
        Dim liquidSize As Decimal
    End Structure

    ''' <summary>
    ''' amount holds text already formatted with its mass unit for display, while quantity holds the
    ''' raw mass used for pricing; hidePrice suppresses the price cell for that row even when prices
    ''' are shown.
    ''' </summary>
    Structure TotalRefrigerantChargeAmountItemValue
        Dim refrigerant As String
        Dim amount As String
        Dim quantity As Decimal
        Dim unitPrice As Decimal
        Dim description As String
        Dim remarks As String
        Dim hidePrice As Boolean
    End Structure

    ''' <summary>
    ''' Temperatures are stored as display text already converted to the document's temperature
    ''' unit.
    ''' </summary>
    Structure OutdoorDesignTemperatureItemValue
        Dim System As String
        Dim CoolingTemperature As String
        Dim HeatingTemperature As String
    End Structure

    ''' <summary>
    ''' Anchor keys for data cells in the sheet template; each block uses its own range of numbers,
    ''' and the GetCol and GetRow calls on exSheet turn a key into the column and row of the block's
    ''' first data row.
    ''' </summary>
    Private Enum Ckey
        ProjectName = 1
        OutdoorUnitsModel = 1001
        OutdoorUnitsQuantity = 1002
        OutdoorUnitsPrice = 1003
        OutdoorUnitsDescription = 1004
        IndoorUnitsModel = 1101
        IndoorUnitsQuantity = 1102
        IndoorUnitsPrice = 1103
        IndoorUnitsDescription = 1104
        DXKitItemsModel = 2001
        DXKitItemsQuantity = 2002
        DXKitItemsPrice = 2003
        DXKitItemsDescription = 2004
        VentilatorsModel = 1111
        VentilatorsQuantity = 1112
        VentilatorsPrice = 1113
        VentilatorsDescription = 1114
        ERVControlInterfacesModel = 1121
        ERVControlInterfacesQuantity = 1122
        ERVControlInterfacesPrice = 1123
        ERVControlInterfacesDescription = 1124
        YJointsModel = 1201
        YJointsQuantity = 1202
        YJointsPrice = 1203
        YJointsDescription = 1204
        MultiFlowSelectorsModel = 1301
        MultiFlowSelectorsQuantity = 1302
        MultiFlowSelectorsPrice = 1303
        MultiFlowSelectorsDescription = 1304
        LeakDetectorIFsModel = 1351
        LeakDetectorIFsQuantity = 1352
        LeakDetectorIFsPrice = 1353
        LeakDetectorIFsDescription = 1354
        AccessoriesModel = 1401
        AccessoriesQuantity = 1402
        AccessoriesPrice = 1403
        AccessoriesDescription = 1404
        CentralControlDevicesModel = 1501
        CentralControlDevicesQuantity = 1502
        CentralControlDevicesPrice = 1503
        CentralControlDevicesDescription = 1504
        PipingLengthPipeDiameter = 1601
        PipingLengthTotalLength = 1602
        PipingLengthPrice = 1603
        PipingLengthGasSide = 1604
        PipingLengthDischargeSide = 1605
        PipingLengthLiquidSize = 1606
        TotalRefrigerantChargeAmountRefrigerant = 1701
        TotalRefrigerantChargeAmountAmount = 1702
        TotalRefrigerantChargeAmountPrice = 1703
        TotalRefrigerantChargeAmountDescription = 1704
        TotalRefrigerantChargeAmountRemarks = 1705
        TotalRefrigerantChargeAmountTotal = 1711
        CustomItemDescription = 1901
        CustomItemPrice = 1903
        TotalPrice = 1721
        OutdoorDesignTemperatureSystem = 1801
        OutdoorDesignTemperatureCoolingTemperature = 1804
        OutdoorDesignTemperatureHeatingTemperature = 1814
    End Enum

    ''' <summary>
    ''' Anchor keys for the fixed header and caption cells, filled with localized strings by
    ''' setSheetTitle.
    ''' </summary>
    Private Enum TitleCkey
        Title002 = 2
        Title011 = 11
        Title012 = 12
        Title013 = 13
        Title014 = 14
        Title015 = 15
        Title021 = 21
        Title022 = 22
        Title023 = 23
        Title024 = 24
        Title025 = 25
        Title121 = 121
        Title122 = 122
        Title123 = 123
        Title124 = 124
        Title125 = 125
        Title031 = 31
        Title032 = 32
        Title033 = 33
        Title034 = 34
        Title035 = 35
        Title041 = 41
        Title042 = 42
        Title043 = 43
        Title044 = 44
        Title045 = 45
        Title051 = 51
        Title052 = 52
        Title053 = 53
        Title054 = 54
        Title055 = 55
        Title061 = 61
        Title062 = 62
        Title063 = 63
        Title064 = 64
        Title065 = 65
        Title131 = 131
        Title132 = 132
        Title133 = 133
        Title134 = 134
        Title135 = 135
        Title071 = 71
        Title072 = 72
        Title073 = 73
        Title074 = 74
        Title075 = 75
        Title081 = 81
        Title082 = 82
        Title083 = 83
        Title084 = 84
        Title085 = 85
        Title091 = 91
        Title092 = 92
        Title093 = 93
        Title094 = 94
        Title095 = 95
        Title096 = 96
        Title097 = 97
        Title101 = 101
        Title102 = 102
        Title103 = 103
        Title104 = 104
        Title105 = 105
        Title106 = 106
        Title107 = 107
        Title108 = 108
        Title111 = 111
        Title112 = 112
        Title113 = 113
        Title114 = 114
        Title115 = 115
        Title116 = 116
        Title117 = 117
        Title118 = 118
        Title119 = 119
        Title10001 = 10001
    End Enum

    ''' <summary>
    ''' Shared by getValues, every update method and the Add helpers; it is a structure field, so
    ''' members are updated in place through _values and With _values.
    ''' </summary>
    Private _values As OutputValues
    ''' <summary>
    ''' Passed to InitializeSheet as the rows per page and the heading rows, which the base class
    ''' uses when it splits the detail rows into pages.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 62
    Private Const _HeadRowCnt As Integer = 5

    ''' <summary>
    ''' When False, GetPrice and GetTSPrice return zero, custom items and the total row get no rows,
    ''' and setHidePriceHeader clears the price column headings.
    ''' </summary>
    Public Property IsShowPrice() As Boolean
        Get
            Return isShowPriceValue
        End Get
        Set(ByVal value As Boolean)
            isShowPriceValue = value
        End Set
    End Property

    ''' <summary>
    ''' True lists each outdoor-unit set as one combined model row; False lists the individual
    ''' outdoor units of the set, and only the set itself carries the price that goes into the
    ''' total.
    ''' </summary>
    Public Property IsShowOutdoorUnitsCombined() As Boolean
        Get
            Return isShowOutdoorUnitsCombinedValue
        End Get
        Set(ByVal value As Boolean)
            isShowOutdoorUnitsCombinedValue = value
        End Set
    End Property

    ''' <summary>
    ''' The sheet takes its display name from a localized string and is inserted after the base
    ''' sheet returned for index 5.
    ''' </summary>
    Public Sub New(ByVal document As VALVIRIO.SystemDrawing.Model.Document, _
                   ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)
        IndexName = GetString("D0053F0007").Trim
        BaseSheetName = GetSheetName(5)
        InsertAfterSheetName = BaseSheetName
        MyBase._sheetName = IndexName
    End Sub

    ''' <summary>
    ''' Layout merges and header captions are set before updateExcelSheet so the rows that
    ''' GetDetailOffsets inserts or copies already carry the final header state.
    ''' </summary>
    Public Overrides Function UpdateSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        Mode = Modes.Output

        setLayout(exSheet)
        setSheetTitle(exSheet)

        Return updateExcelSheet(exSheet)
    End Function

    ''' <summary>
    ''' PrePageCnt of -1 means no count has been cached yet; otherwise the cached count is returned
    ''' unless isReacquire forces a fresh page-count pass over the same sheet.
    ''' </summary>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, Optional isReacquire As Boolean = False) As Integer
        If isReacquire OrElse PrePageCnt = -1 Then
            Mode = Modes.PageCnt
            ' In PageCnt mode updateExcelSheet only reserves rows, and the base class leaves the
            ' resulting page count in PageCnt.
            If updateExcelSheet(exSheet) Then
                PrePageCnt = PageCnt
            Else
                PrePageCnt = -1
                Return 0
            End If
        End If
        Return PrePageCnt
    End Function

    ''' <summary>
    ''' One full pass over the sheet, shared by both modes; Mode must be set by the caller before
    ''' this runs.
    ''' </summary>
    Private Function updateExcelSheet(ByVal exSheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        ' Data is gathered again on every pass, which also resets TotalPrice to zero so a second
        ' call does not double the total.
        getValues()
        InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)

        ' Called after InitializeSheet so the cleared headings belong to the freshly initialized
        ' sheet.
        setHidePriceHeader(exSheet)

        If Mode = Modes.Output Then exSheet.SetValue(Ckey.ProjectName, _values.ProjectName)

        ' The order of these calls is the vertical order of the blocks on the sheet, and each
        ' block's offsets depend on the rows reserved by the blocks above it.
        updateOutdoorUnits(exSheet)
        updateIndoorUnits(exSheet)
        updateDXKitItems(exSheet)
        updateVentilators(exSheet)
        updateERVControlInterfaces(exSheet)
        updateYJoints(exSheet)
        updateMultiFlowSelectors(exSheet)
        updateLeakDetectorIFs(exSheet)
        updateAccessories(exSheet)
        updateCentralControlDevices(exSheet)
        updatePipingLength(exSheet)
        updateTotalRefrigerantChargeAmount(exSheet)
        updateCustomItem(exSheet)
        ' Must follow every priced block, because it prints TotalPrice as accumulated by the calls
        ' above.
        updateTotalPrice(exSheet)
        updateOutdoorDesignTemperature(exSheet)

        ' Lets the base class complete the pass, after which PageCnt is read by GetPageCnt.
        FinalizeSheet(exSheet)
        Return True

    End Function

    ''' <summary>
    ''' Merges the refrigerant block's description header and data cells to the right. Example: with
    ''' Title105 in column 8 and Title108 in column 11, the plain layout merges columns 8 to 12 on
    ''' the header row, while the remarks layout keeps column 8 as is and merges 11 to 12 for
    ''' remarks.
    ''' </summary>
    Private Sub setLayout(ByVal exSheet As ExSheet)
        Dim srcCol As Integer
        If Not outputRefRemarks Then
            srcCol = exSheet.GetCol(TitleCkey.Title105)
        Else
            srcCol = exSheet.GetCol(TitleCkey.Title108)
        End If
        ' The merge always ends one column right of the remarks column, so both layouts fill the
        ' same width.
        Dim dstCol As Integer = exSheet.GetCol(TitleCkey.Title108) + 1
        Dim row As Integer = exSheet.GetRow(TitleCkey.Title105)
        exSheet.JointCell(srcCol, row, dstCol, row)
        If Not outputRefRemarks Then
            srcCol = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountDescription)
        Else
            srcCol = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountRemarks)
        End If
        dstCol = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountRemarks) + 1
        ' The data-row merge is made once on the template row, so rows copied from it for further
        ' items keep the same merged shape.
        row = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountDescription)
        exSheet.JointCell(srcCol, row, dstCol, row)
    End Sub

    ''' <summary>
    ''' Only clears text in Output mode; in page-count mode the header text does not affect row
    ''' counts, so nothing is touched.
    ''' </summary>
    Private Sub setHidePriceHeader(ByVal exSheet As ExSheet)

        ' Row offset -1 is the row above each price cell, and it is cleared when prices are hidden.
        ' CustomItemPrice is not listed because that block gets no rows when prices are hidden.
        If Mode = Modes.Output AndAlso Not IsShowPrice Then
            exSheet.SetValue(Ckey.OutdoorUnitsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.IndoorUnitsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.DXKitItemsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.VentilatorsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.ERVControlInterfacesPrice, -1, 0, "")
            exSheet.SetValue(Ckey.YJointsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.MultiFlowSelectorsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.LeakDetectorIFsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.AccessoriesPrice, -1, 0, "")
            exSheet.SetValue(Ckey.CentralControlDevicesPrice, -1, 0, "")
            exSheet.SetValue(Ckey.PipingLengthPrice, -1, 0, "")
            exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountPrice, -1, 0, "")
        End If

    End Sub
    ''' <summary>
    ''' 項目：室外機(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateOutdoorUnits(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        Dim offset As Integer

        ' Returns one row offset per outdoor-unit row, relative to the OutdoorUnitsModel anchor;
        ' offsets may jump where a page break falls, which is why rows are always written through
        ' offsets(offset) and not through a running counter.
        offsets = GetDetailOffsets(exSheet, _values.OuList.Count, 1, 2, Ckey.OutdoorUnitsModel, 1)
        If Mode = Modes.Output Then
            offset = 0
            ' Rows are sorted by capacity code, then by model text, so smaller units come first
            ' and equal capacities appear in model order.
            For Each ouItemValue As ItemValue In From i In _values.OuList.Values Order By i.sortValue, i.model
                exSheet.SetValue(Ckey.OutdoorUnitsModel, offsets(offset), 0, ouItemValue.model)
                exSheet.SetValue(Ckey.OutdoorUnitsQuantity, offsets(offset), 0, ouItemValue.quantity)
                ' Rows added as individual units of a set have isPriceOut False and print no
                ' price, because their set's price is counted through OuForTotalList below.
                If IsShowPrice AndAlso ouItemValue.isPriceOut Then
                    Dim total As Decimal = GetMarkupTotal(ouItemValue.quantity, ouItemValue.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.OutdoorUnitsPrice, offsets(offset), 0, totalText)
                End If
                exSheet.SetValue(Ckey.OutdoorUnitsDescription, offsets(offset), 0, ouItemValue.description)

                '値に応じて行高欲調整
                Dim col As Integer = exSheet.GetCol(Ckey.OutdoorUnitsModel)
                Dim row As Integer = exSheet.GetRow(Ckey.OutdoorUnitsModel) + offsets(offset)
                ' Turns on fit for the model cell so long model text adjusts to the cell.
                exSheet.XlBook.Pos(col, row).Attr.Fit = True

                offset = offset + 1
            Next
            ' The outdoor share of TotalPrice comes from OuForTotalList, not from the printed
            ' rows, so each set is charged once however its units are listed. Example: two sets
            ' priced 1500 with a 10 percent markup add 2 × 1500 × 1.1 = 3300.
            If IsShowPrice Then
                For Each ouItemValue As ItemValue In _values.OuForTotalList.Values
                    _values.TotalPrice += GetMarkupTotal(ouItemValue.quantity, ouItemValue.unitPrice)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' 項目：室内機(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateIndoorUnits(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)

        ' Like every detail block, the offsets are taken in both modes so page counting and output
        ' reserve the same rows.
        offsets = GetDetailOffsets(exSheet, _values.IuList.Count, 1, 2, Ckey.IndoorUnitsModel, 1)
        If Mode = Modes.Output Then
            Dim offset As Integer = 0
            ' Sorted by type name first, then capacity, then model, so units of one type are
            ' grouped and ordered by size.
            For Each iuItemValue As ItemValue In From i In _values.IuList.Values Order By i.stringSortValue, i.sortValue, i.model
                Dim total As Decimal
                Dim totalText As String

                exSheet.SetValue(Ckey.IndoorUnitsModel, offsets(offset), 0, iuItemValue.model)
                exSheet.SetValue(Ckey.IndoorUnitsQuantity, offsets(offset), 0, iuItemValue.quantity)
                ' Each indoor-unit row both prints its marked-up price and adds it to TotalPrice,
                ' so printed prices and the total agree.
                If IsShowPrice Then
                    total = GetMarkupTotal(iuItemValue.quantity, iuItemValue.unitPrice)
                    totalText = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.IndoorUnitsPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.IndoorUnitsDescription, offsets(offset), 0, iuItemValue.description)

                offset = offset + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' 項目：IP-DXキット(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateDXKitItems(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)

        ' DX kit controllers carry capacity 0 as their sort value, so they sort ahead of the
        ' valves, which carry the indoor unit's capacity.
        offsets = GetDetailOffsets(exSheet, _values.DxList.Count, 1, 2, Ckey.DXKitItemsModel, 1)
        If Mode = Modes.Output Then
            Dim offset As Integer = 0
            ' Same write pattern as the indoor-unit block: model, quantity, optional price added
            ' to TotalPrice, then description.
            For Each itemValue As ItemValue In From i In _values.DxList.Values Order By i.sortValue, i.model
                Dim total As Decimal
                Dim totalText As String

                exSheet.SetValue(Ckey.DXKitItemsModel, offsets(offset), 0, itemValue.model)
                exSheet.SetValue(Ckey.DXKitItemsQuantity, offsets(offset), 0, itemValue.quantity)
                If IsShowPrice Then
                    total = GetMarkupTotal(itemValue.quantity, itemValue.unitPrice)
                    totalText = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.DXKitItemsPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.DXKitItemsDescription, offsets(offset), 0, itemValue.description)

                offset = offset + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' 項目：全熱交換器(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateVentilators(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)

        ' Ventilator rows sort by maximum air volume, which AddVentiList stores in sortValue, then
        ' by model.
        offsets = GetDetailOffsets(exSheet, _values.VentiList.Count, 1, 2, Ckey.VentilatorsModel, 1)
        If Mode = Modes.Output Then
            Dim offset As Integer = 0
            For Each itemValue As ItemValue In From i In _values.VentiList.Values Order By i.sortValue, i.model
                Dim total As Decimal
                Dim totalText As String

                exSheet.SetValue(Ckey.VentilatorsModel, offsets(offset), 0, itemValue.model)
                exSheet.SetValue(Ckey.VentilatorsQuantity, offsets(offset), 0, itemValue.quantity)
                If IsShowPrice Then
                    total = GetMarkupTotal(itemValue.quantity, itemValue.unitPrice)
                    totalText = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.VentilatorsPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.VentilatorsDescription, offsets(offset), 0, itemValue.description)

                offset = offset + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' 項目：全熱交換器用コントロール(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateERVControlInterfaces(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        Dim offset As Integer

        offsets = GetDetailOffsets(exSheet, _values.ErvList.Count, 1, 2, Ckey.ERVControlInterfacesModel, 1)
        If Mode = Modes.Output Then
            offset = 0
            ' Unlike the blocks above, ERV control rows are written in the dictionary's own
            ' enumeration order, without sorting.
            For Each ervItemValue As ItemValue In _values.ErvList.Values
                exSheet.SetValue(Ckey.ERVControlInterfacesModel, offsets(offset), 0, ervItemValue.model)
                exSheet.SetValue(Ckey.ERVControlInterfacesQuantity, offsets(offset), 0, ervItemValue.quantity)
                If IsShowPrice Then
                    Dim total As Decimal = GetMarkupTotal(ervItemValue.quantity, ervItemValue.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.ERVControlInterfacesPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.ERVControlInterfacesDescription, offsets(offset), 0, ervItemValue.description)

                offset = offset + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' 項目：以下、必要な数量を計上(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    ''' <remarks>Yジョイント</remarks>
    Private Sub updateYJoints(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        Dim offset As Integer

        ' Header joints and branch pipes share this block, merged by model text, so a model used
        ' both ways appears as one row.
        offsets = GetDetailOffsets(exSheet, _values.YjList.Count, 1, 2, Ckey.YJointsModel, 1)
        If Mode = Modes.Output Then
            offset = 0
            ' No sorting here either; rows follow the dictionary's enumeration order.
            For Each itemValue As ItemValue In _values.YjList.Values
                exSheet.SetValue(Ckey.YJointsModel, offsets(offset), 0, itemValue.model)
                exSheet.SetValue(Ckey.YJointsQuantity, offsets(offset), 0, itemValue.quantity)
                If IsShowPrice Then
                    Dim total As Decimal = GetMarkupTotal(itemValue.quantity, itemValue.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.YJointsPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.YJointsDescription, offsets(offset), 0, itemValue.description)

                offset = offset + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' 項目：MFセレクター(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateMultiFlowSelectors(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        Dim offset As Integer

        ' Multi-flow selector rows, unsorted; the selector models may include the inner selectors
        ' of DX kits, which getValues adds in place of the selector's own master.
        offsets = GetDetailOffsets(exSheet, _values.MfsList.Count, 1, 2, Ckey.MultiFlowSelectorsModel, 1)
        If Mode = Modes.Output Then
            offset = 0
            For Each itemValue As ItemValue In _values.MfsList.Values
                exSheet.SetValue(Ckey.MultiFlowSelectorsModel, offsets(offset), 0, itemValue.model)
                exSheet.SetValue(Ckey.MultiFlowSelectorsQuantity, offsets(offset), 0, itemValue.quantity)
                If IsShowPrice Then
                    Dim total As Decimal = GetMarkupTotal(itemValue.quantity, itemValue.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.MultiFlowSelectorsPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.MultiFlowSelectorsDescription, offsets(offset), 0, itemValue.description)

                offset = offset + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' 項目：リークディテクターIF(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateLeakDetectorIFs(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        Dim offset As Integer

        ' Leak detector interface rows, unsorted; the detectors and options attached to them are
        ' counted in the accessories block instead.
        offsets = GetDetailOffsets(exSheet, _values.LdIFList.Count, 1, 2, Ckey.LeakDetectorIFsModel, 1)
        If Mode = Modes.Output Then
            offset = 0
            For Each itemValue As ItemValue In _values.LdIFList.Values
                exSheet.SetValue(Ckey.LeakDetectorIFsModel, offsets(offset), 0, itemValue.model)
                exSheet.SetValue(Ckey.LeakDetectorIFsQuantity, offsets(offset), 0, itemValue.quantity)
                If IsShowPrice Then
                    Dim total As Decimal = GetMarkupTotal(itemValue.quantity, itemValue.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.LeakDetectorIFsPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.LeakDetectorIFsDescription, offsets(offset), 0, itemValue.description)

                offset = offset + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' 項目：アクセサリー類(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateAccessories(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        Dim offset As Integer

        ' Accessories gather options, remote controllers, timers, panels, valves and leak
        ' detectors from many sources in getValues, all merged by model text.
        offsets = GetDetailOffsets(exSheet, _values.AcList.Count, 1, 2, Ckey.AccessoriesModel, 1)
        If Mode = Modes.Output Then
            offset = 0
            For Each itemValue As ItemValue In _values.AcList.Values
                exSheet.SetValue(Ckey.AccessoriesModel, offsets(offset), 0, itemValue.model)
                exSheet.SetValue(Ckey.AccessoriesQuantity, offsets(offset), 0, itemValue.quantity)
                If IsShowPrice Then
                    Dim total As Decimal = GetMarkupTotal(itemValue.quantity, itemValue.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.AccessoriesPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.AccessoriesDescription, offsets(offset), 0, itemValue.description)

                offset = offset + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' 項目：集中管理機器(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateCentralControlDevices(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        Dim offset As Integer

        ' Central control rows come from a document-wide list, not from any single tubing system.
        offsets = GetDetailOffsets(exSheet, _values.CcdList.Count, 1, 2, Ckey.CentralControlDevicesModel, 1)
        If Mode = Modes.Output Then
            offset = 0
            For Each itemValue As ItemValue In _values.CcdList.Values
                exSheet.SetValue(Ckey.CentralControlDevicesModel, offsets(offset), 0, itemValue.model)
                exSheet.SetValue(Ckey.CentralControlDevicesQuantity, offsets(offset), 0, itemValue.quantity)
                If IsShowPrice Then
                    Dim total As Decimal = GetMarkupTotal(itemValue.quantity, itemValue.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.CentralControlDevicesPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.CentralControlDevicesDescription, offsets(offset), 0, itemValue.description)

                offset = offset + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' 項目：以下、必要な数量を計上(単位M)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    ''' <remarks>配管長</remarks>
    Private Sub updatePipingLength(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        Dim offset As Integer

        ' One row per distinct pipe diameter, anchored on the PipingLengthPipeDiameter cell.
        offsets = GetDetailOffsets(exSheet, _values.PlList.Count, 1, 2, Ckey.PipingLengthPipeDiameter, 1)
        If Mode = Modes.Output Then
            offset = 0
            ' Ordering by the dictionary key puts the rows in ascending diameter order.
            For Each plItemValue As KeyValuePair(Of Decimal, PipingLengthItemValue) In From kvp In _values.PlList Order By kvp.Key

                exSheet.SetValue(Ckey.PipingLengthPipeDiameter, offsets(offset), 0, plItemValue.Value.pipeDiameter)
                ' Lengths are stored in the base unit and converted here to the document's length
                ' unit with its unit text.
                exSheet.SetValue(Ckey.PipingLengthTotalLength, offsets(offset), 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, plItemValue.Value.totalLength, False, False))
                If IsShowPrice Then
                    ' The piping price uses the total length as the quantity, so it is the length
                    ' times the unit price per length, with markup.
                    Dim total As Decimal = GetMarkupTotal(plItemValue.Value.totalLength, plItemValue.Value.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.PipingLengthPrice, offsets(offset), 0, totalText)
                    _values.TotalPrice += total
                End If
                ' The three side columns split totalLength by where each diameter was used;
                ' together they add up to the total column.
                exSheet.SetValue(Ckey.PipingLengthGasSide, offsets(offset), 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, plItemValue.Value.gasSide, False, False))
                exSheet.SetValue(Ckey.PipingLengthDischargeSide, offsets(offset), 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, plItemValue.Value.dischargeSide, False, False))
                exSheet.SetValue(Ckey.PipingLengthLiquidSize, offsets(offset), 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, plItemValue.Value.liquidSize, False, False))

                offset = offset + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' 項目：以下、必要な数量を計上(単位M)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    ''' <remarks>冷媒充填量</remarks>
    Private Sub updateTotalRefrigerantChargeAmount(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)

        ' Row count for the block: each list's rows plus one total row for each list that is not
        ' empty, plus one caption row between them when both exist. Example: 2 regular rows and 2
        ' R32 rows give 2 + 1 + 1 + 2 + 1 = 7 rows.
        Dim n As Integer = 0
        n += _values.TrcaList.Count
        If _values.TrcaList.Count > 0 Then
            n += 1
        End If
        If _values.TrcaList.Count > 0 AndAlso _values.TrcaListR32.Count > 0 Then
            n += 1
        End If
        n += _values.TrcaListR32.Count
        If _values.TrcaListR32.Count > 0 Then
            n += 1
        End If

        ' Reserved rows are used in this order: regular items, regular total, R32 caption, R32
        ' items, R32 total; in the 7-row example these are offsets 0 to 1, 2, 3, 4 to 5 and 6.
        offsets = GetDetailOffsets(exSheet, n, 1, 2, Ckey.TotalRefrigerantChargeAmountRefrigerant, 1)

        ' Page counting needs only the reservation above; everything below changes text,
        ' formatting and rows for output.
        If Not Mode = Modes.Output Then
            Return
        End If

        Dim outputOffset As Integer = 0

        If _values.TrcaList.Count > 0 Then
            For Each trcaItemValue As TotalRefrigerantChargeAmountItemValue In _values.TrcaList
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRefrigerant, offsets(outputOffset), 0, trcaItemValue.refrigerant)
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountAmount, offsets(outputOffset), 0, trcaItemValue.amount)
                ' Large-PAC rows after the first pair have hidePrice set, so only the first pair
                ' of each such system shows and adds a price.
                If IsShowPrice AndAlso Not trcaItemValue.hidePrice Then
                    Dim total As Decimal = GetMarkupTotal(trcaItemValue.quantity, trcaItemValue.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountPrice, offsets(outputOffset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountDescription, offsets(outputOffset), 0, trcaItemValue.description)
                ' Remarks are written only in the remarks layout and only when non-empty; the cell
                ' is bold and fitted so long model text stays readable.
                If outputRefRemarks AndAlso Not String.IsNullOrEmpty(trcaItemValue.remarks) Then
                    exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRemarks, offsets(outputOffset), 0, trcaItemValue.remarks)
                    Dim c As Integer = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountRemarks)
                    Dim r As Integer = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountRemarks) + offsets(outputOffset)
                    exSheet.XlBook.Pos(c, r, c, r).Attr.FontStyle = xlFontStyle.fsBold
                    exSheet.XlBook.Pos(c, r).Attr.Fit = True
                End If

                outputOffset += 1
            Next

            ' The total row sits in the slot right after the last regular item.
            updateAaTotal(exSheet, offsets(outputOffset), CDec(_values.TotalAmount))

            outputOffset += 1
        End If

        ' Uses the same format string as the Title102 header, filled with R32, so the second
        ' block's caption matches the shape of the first block's header.
        Dim r32CaptionR32 As String = String.Format(GetString("D0094F0009"), "R32")

        ' The caption slot between the blocks is handled by where the page breaks fall around it,
        ' since a gap between consecutive offsets marks a break.
        If _values.TrcaList.Count > 0 AndAlso _values.TrcaListR32.Count > 0 Then
            ' If a break falls just before the caption slot, that row is deleted and OffsetRow is
            ' reduced to match; outputOffset is not advanced, so the first R32 item takes that
            ' slot and the R32 loop writes the caption in the row above it.
            If offsets(outputOffset) - offsets(outputOffset - 1) > 1 Then
                Dim r As Integer = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountRefrigerant) + offsets(outputOffset)

                OffsetRow -= DeleteRow(exSheet, r, 1)
            ElseIf offsets(outputOffset + 1) - offsets(outputOffset) > 1 Then
                Dim clmS As Integer = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountRefrigerant)
                Dim clmE As Integer = clmS + 5
                Dim fmtPos As Integer = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountRefrigerant) + offsets(outputOffset)

                exSheet.XlBook.Pos(clmS, fmtPos, clmE, fmtPos).Attr.LineBottom(0, Color.Black)

                outputOffset += 1
            Else
                ' With no break, the row just above the first regular item is copied into the
                ' caption slot, so the R32 block gets a header row with the same look, and the
                ' caption text then replaces its first cell.
                Dim fromRow As Integer = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountRefrigerant) + offsets(0) - 1
                Dim toRow As Integer = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountRefrigerant) + offsets(outputOffset)

                DeleteRow(exSheet, toRow, 1)
                CopyRow(exSheet, fromRow, 1, toRow)
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRefrigerant, offsets(outputOffset), 0, r32CaptionR32)

                outputOffset += 1
            End If
        End If

        If _values.TrcaListR32.Count > 0 Then
            For Each trcaItemValue As TotalRefrigerantChargeAmountItemValue In _values.TrcaListR32
                ' A gap before an R32 row, or R32 items with no regular block above, means the row
                ' above is a fresh header position, so the R32 caption is written there; this
                ' repeats after every page break inside the block.
                If outputOffset = 0 OrElse offsets(outputOffset) - offsets(outputOffset - 1) > 1 Then
                    exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRefrigerant, offsets(outputOffset) - 1, 0, r32CaptionR32)
                End If
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRefrigerant, offsets(outputOffset), 0, trcaItemValue.refrigerant)
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountAmount, offsets(outputOffset), 0, trcaItemValue.amount)
                If IsShowPrice AndAlso Not trcaItemValue.hidePrice Then
                    Dim total As Decimal = GetMarkupTotal(trcaItemValue.quantity, trcaItemValue.unitPrice)
                    Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                    exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountPrice, offsets(outputOffset), 0, totalText)
                    _values.TotalPrice += total
                End If
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountDescription, offsets(outputOffset), 0, trcaItemValue.description)
                If outputRefRemarks AndAlso Not String.IsNullOrEmpty(trcaItemValue.remarks) Then
                    exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRemarks, offsets(outputOffset), 0, trcaItemValue.remarks)
                    Dim c As Integer = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountRemarks)
                    Dim r As Integer = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountRemarks) + offsets(outputOffset)
                    exSheet.XlBook.Pos(c, r, c, r).Attr.FontStyle = xlFontStyle.fsBold
                    exSheet.XlBook.Pos(c, r).Attr.Fit = True
                End If

                outputOffset += 1
            Next
            ' Same check for the total row, so a page break right before the R32 total still gets
            ' a caption above it.
            If outputOffset = 0 OrElse offsets(outputOffset) - offsets(outputOffset - 1) > 1 Then
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRefrigerant, offsets(outputOffset) - 1, 0, r32CaptionR32)
            End If

            ' CDec narrows the double to Decimal before updateAaTotal formats it as a mass with
            ' unit text.
            updateAaTotal(exSheet, offsets(outputOffset), CDec(_values.TotalAmountR32))

            outputOffset += 1
        End If
    End Sub

    ''' <summary>
    ''' Writes a block's total row: a localized label right-aligned in the refrigerant column and
    ''' the amount in the amount column, with both cells bold.
    ''' </summary>
    Private Sub updateAaTotal(exSheet As ExSheet, offset As Integer, amount As Double)
        exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRefrigerant, offset, 0, GetString("D0094F0010"))
        Dim totalAmountText As String = _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.MassOrWeight, amount, False, False)
        exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountAmount, offset, 0, totalAmountText)
        Dim cls As Integer = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountRefrigerant)
        Dim cle As Integer = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountAmount)
        Dim row As Integer = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountAmount) + offset
        exSheet.XlBook.Pos(cls, row, cle, row).Attr.FontStyle = xlFontStyle.fsBold
        exSheet.XlBook.Pos(cls, row, cls, row).Attr.PosHorz = xlPosHorz.Right
    End Sub

    ''' <summary>
    ''' 項目：その他数量<カスタムアイテム>(台数)を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateCustomItem(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        Dim offset As Integer

        ' Custom items get rows only when prices are shown, since each custom row is nothing but a
        ' description and a price.
        offsets = GetDetailOffsets(exSheet, IIf(IsShowPrice, _values.CustList.Count, 0), 1, 0, Ckey.CustomItemDescription, 1)
        If Mode = Modes.Output AndAlso IsShowPrice Then
            offset = 0
            For Each spItemValue As CustomItemValue In _values.CustList.Values
                exSheet.SetValue(Ckey.CustomItemDescription, offsets(offset), 0, spItemValue.description)
                ' Custom quantities can be fractional; the price is the quantity times the unit
                ' price with markup, and it adds to TotalPrice like any other row.
                Dim total As Decimal = GetMarkupTotal(spItemValue.quantity, spItemValue.unitPrice)
                Dim totalText As String = _document.UnitSetting.CurrenyToUnitWithUnitText(total)
                exSheet.SetValue(Ckey.CustomItemPrice, offsets(offset), 0, totalText)
                _values.TotalPrice += total
                offset += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' 項目：総合計を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateTotalPrice(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)
        ' One total row when prices are shown, none otherwise, so hidden prices leave no empty
        ' total line.
        Dim rowCnt As Integer = IIf(IsShowPrice, 1, 0)

        ' The total uses the splittable fixed-row allocator rather than GetDetailOffsets, since it
        ' is a single fixed row.
        offsets = GetSplittableFixedOffsets(exSheet, rowCnt, 1, 0, Ckey.TotalPrice, 1)
        If Mode = Modes.Output AndAlso rowCnt > 0 Then
            exSheet.SetValue(Ckey.TotalPrice, offsets(0), 0, _document.UnitSetting.CurrenyToUnitWithUnitText(_values.TotalPrice))
        End If

    End Sub

    ''' <summary>
    ''' 項目：外気設計温度を出力します
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub updateOutdoorDesignTemperature(ByVal exSheet As ExSheet)
        Dim offsets As List(Of Integer)

        ' Same pattern as the other detail blocks, but with 2 as the last argument.
        offsets = GetDetailOffsets(exSheet, _values.OdtList.Count, 1, 2, Ckey.OutdoorDesignTemperatureSystem, 2)
        If Mode = Modes.Output Then
            Dim offset As Integer = 0
            ' One row per system name, in the order AddOdtList first saw each name.
            For Each odtItemValue As OutdoorDesignTemperatureItemValue In _values.OdtList.Values
                exSheet.SetValue(Ckey.OutdoorDesignTemperatureSystem, offsets(offset), 0, odtItemValue.System)
                exSheet.SetValue(Ckey.OutdoorDesignTemperatureCoolingTemperature, offsets(offset), 0, odtItemValue.CoolingTemperature)
                exSheet.SetValue(Ckey.OutdoorDesignTemperatureHeatingTemperature, offsets(offset), 0, odtItemValue.HeatingTemperature)

                offset = offset + 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' シートタイトルの出力を行います
    ''' </summary>
    ''' <param name="exSheet">エクセルシートへの参照</param>
    Private Sub setSheetTitle(ByVal exSheet As ExSheet)
        ' Scans the output systems once to learn which refrigerants are present and whether large
        ' PAC and non-large-PAC systems are mixed, which decide the captions below.
        Dim isLargePAC As Boolean = False
        Dim acAccom As Boolean = False
        Dim isR410a As Boolean = False
        Dim isR32 As Boolean = False
        Dim isR454b As Boolean = False
        For Each ts As TubingSystem In _document.TubingSystems
            If IsOutputTS(ts) Then
                Select Case ts.RefrigerantTypeROM
                    Case RefrigerantTypeKeys.r410a
                        isR410a = True
                    Case RefrigerantTypeKeys.r32
                        isR32 = True
                    Case RefrigerantTypeKeys.R454B
                        isR454b = True
                End Select
                If ts.isLargePAC Then
                    isLargePAC = True
                Else
                    acAccom = True
                End If
            End If
        Next
        With exSheet
            .SetValue(TitleCkey.Title002, GetString("D0094F0000"))
            ' The outdoor-unit caption shows the large-PAC text alone when every output system is
            ' large PAC, both texts joined by a slash when they are mixed, and the normal text
            ' otherwise.
            If isLargePAC Then
                If acAccom Then
                    .SetValue(TitleCkey.Title011, String.Format("{0} / {1}", GetString("D0039F0013"), GetString("D0050F0034")))
                Else
                    .SetValue(TitleCkey.Title011, GetString("D0050F0034"))
                End If
            Else
                .SetValue(TitleCkey.Title011, GetString("D0039F0013"))
            End If
            .SetValue(TitleCkey.Title012, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title013, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title014, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title015, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title021, GetString("D0039F0020"))
            .SetValue(TitleCkey.Title022, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title023, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title024, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title025, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title121, GetString("D0001F0502"))
            .SetValue(TitleCkey.Title122, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title123, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title124, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title125, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title031, GetString("D0059F0014"))
            .SetValue(TitleCkey.Title032, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title033, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title034, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title035, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title041, GetString("D0059F0015"))
            .SetValue(TitleCkey.Title042, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title043, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title044, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title045, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title051, GetString("D0094F0001"))
            .SetValue(TitleCkey.Title052, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title053, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title054, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title055, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title061, GetString("D0094F0002"))
            .SetValue(TitleCkey.Title062, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title063, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title064, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title065, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title131, GetString("D0001F1489"))
            .SetValue(TitleCkey.Title132, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title133, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title134, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title135, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title071, GetString("D0020F0044"))
            .SetValue(TitleCkey.Title072, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title073, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title074, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title075, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title081, GetString("D0088F0007"))
            .SetValue(TitleCkey.Title082, GetString("D0001F0219"))
            .SetValue(TitleCkey.Title083, GetString("D0001F0220"))
            .SetValue(TitleCkey.Title084, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title085, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title091, GetString("D0094F0003"))
            .SetValue(TitleCkey.Title092, GetString("D0005F0131"))
            .SetValue(TitleCkey.Title093, GetString("D0094F0004"))
            .SetValue(TitleCkey.Title094, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title095, GetString("D0094F0005"))
            .SetValue(TitleCkey.Title096, GetString("D0094F0006"))
            .SetValue(TitleCkey.Title097, GetString("D0094F0007"))
            .SetValue(TitleCkey.Title101, GetString("D0094F0008"))
            ' Only one refrigerant name is shown, chosen in the order R410A, then R454B, then R32.
            ' Example: a document with R32 and R454B systems shows R454B; with none of the three
            ' the name is empty.
            Dim titleNamePipe2 As String = ""
            If isR410a Then
                titleNamePipe2 = "R410A"
            ElseIf isR454b Then
                titleNamePipe2 = "R454B"
            ElseIf isR32 Then
                titleNamePipe2 = "R32"
            End If
            .SetValue(TitleCkey.Title102, String.Format(GetString("D0094F0009"), titleNamePipe2))
            .SetValue(TitleCkey.Title103, GetString("D0050F0028"))
            .SetValue(TitleCkey.Title104, GetString("D0050F0012"))
            .SetValue(TitleCkey.Title105, GetString("D0050F0009"))
            ' The remarks heading appears only in the remarks layout, matching the merge made by
            ' setLayout.
            If outputRefRemarks Then .SetValue(TitleCkey.Title108, GetString("D0005F0029"))
            .SetValue(TitleCkey.Title106, GetString("D0094F0010"))
            .SetValue(TitleCkey.Title107, GetString("D0094F0011"))
            .SetValue(TitleCkey.Title111, GetString("D0094F0012"))
            .SetValue(TitleCkey.Title112, GetString("D0001F0235"))
            .SetValue(TitleCkey.Title113, GetString("D0094F0013"))
            .SetValue(TitleCkey.Title114, GetString("D0050F0009"))
            .SetValue(TitleCkey.Title115, GetString("DO001O0024"))
            .SetValue(TitleCkey.Title116, GetString("D0024F0007"))
            .SetValue(TitleCkey.Title117, GetString("D0034F0014"))
            .SetValue(TitleCkey.Title118, GetString("D0024F0008"))
            .SetValue(TitleCkey.Title119, GetString("D0034F0015"))
            ' This extra caption is written only in simple mode when the output target is Excel.
            If IsSimpleMode AndAlso ProcessingMode = OutputMode.Excel Then
                .SetValue(TitleCkey.Title10001, GetString("D0059F0022"))
            End If
        End With
    End Sub

    Private Function IsCustomStd(ByVal ts As TubingSystem) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds all row data from the document: resets every collection, walks the output tubing
    ''' systems, feeds each part to the matching Add helper, then adds custom prices and central
    ''' controllers.
    ''' </summary>
    Private Sub getValues()
        _values.ProjectName = _document.Properties.SubjectName.Trim

        ' New instances, not cleared ones, so each pass starts empty and TotalPrice restarts at
        ' zero.
        _values.OuForTotalList = New Dictionary(Of String, ItemValue)
        _values.OuList = New Dictionary(Of String, ItemValue)
        _values.IuList = New Dictionary(Of String, ItemValue)
        _values.DxList = New Dictionary(Of String, ItemValue)
        _values.VentiList = New Dictionary(Of String, ItemValue)
        _values.ErvList = New Dictionary(Of String, ItemValue)
        _values.YjList = New Dictionary(Of String, ItemValue)
        _values.MfsList = New Dictionary(Of String, ItemValue)
        _values.LdIFList = New Dictionary(Of String, ItemValue)
        _values.AcList = New Dictionary(Of String, ItemValue)
        _values.CcdList = New Dictionary(Of String, ItemValue)
        _values.PlList = New Dictionary(Of Decimal, PipingLengthItemValue)
        _values.TrcaList = New List(Of TotalRefrigerantChargeAmountItemValue)
        _values.TotalAmount = 0.0
        _values.TrcaListR32 = New List(Of TotalRefrigerantChargeAmountItemValue)
        _values.TotalAmountR32 = 0.0
        _values.CustList = New Dictionary(Of Integer, CustomItemValue)
        _values.TotalPrice = 0
        _values.OdtList = New Dictionary(Of String, OutdoorDesignTemperatureItemValue)


        ' Systems rejected by IsOutputTS contribute nothing, which matches the systems
        ' setSheetTitle considers.
        For Each ts As TubingSystem In _document.TubingSystems
            If Not IsOutputTS(ts) Then
                Continue For
            End If

            Dim setOu As FixedOutdoorUnit = Nothing
            Dim model As String = String.Empty

            ' An outdoor-unit set is counted in one of three ways: the selected set, else the
            ' master of the first outdoor unit, else the large-PAC outdoor unit; a system with
            ' none of these adds no outdoor row.
            If ts.SetOutdoorUnit IsNot Nothing Then
                setOu = ts.SetOutdoorUnit
                ' Combined mode prints the set as one priced row, using the anti-corrosion model
                ' name when the system requires it.
                If IsShowOutdoorUnitsCombined Then
                    model = setOu.ModelName(ts.AntiCorrosion)
                    AddOuList(UnitPriceObjectKeys.ou, setOu.Key, model, setOu.Division.DivisionName, setOu.CapacityCode, ts)
                Else
                    ' Individual mode prints each physical unit, and the set price still reaches
                    ' the total through OuForTotalList.
                    If ts.OutdoorUnits IsNot Nothing AndAlso ts.OutdoorUnits.Count > 0 Then
                        AddOuList(UnitPriceObjectKeys.ou, setOu, ts.OutdoorUnits, ts)
                    End If
                End If
            ElseIf ts.OutdoorUnits IsNot Nothing AndAlso ts.OutdoorUnits.Count > 0 Then
                ' Without a set, the first unit's master stands for the system and is counted as
                ' one unit.
                setOu = ts.OutdoorUnits.ItemAt(0).Master
                model = setOu.ModelName(ts.AntiCorrosion)

                AddOuList(UnitPriceObjectKeys.ou, setOu.Key, model, setOu.Division.DivisionName, setOu.CapacityCode, ts)
            ElseIf ts.isLargePAC Then
                setOu = ts.LargePACDetail.OutdoorUnit
                model = ts.LargePACDetail.PACModelName
                Dim capacityHP As Decimal = ts.LargePACDetail.CapacityHP
                AddOuList(UnitPriceObjectKeys.ou_largePac, ts.LargePACDetail.Key, model, setOu.Division.DivisionName, capacityHP, ts)
            End If

            ' Collects the physical outdoor units, from the unit list or from the low-to-high
            ' large-PAC positions, so their options can be counted.
            Dim outUnits As New List(Of OutdoorUnit)
            If ts.OutdoorUnits IsNot Nothing AndAlso ts.OutdoorUnits.Count > 0 Then
                outUnits.AddRange(ts.OutdoorUnits)
            ElseIf ts.isLargePAC Then
                For lrgPacSysPos As LargePACSysPos = LargePACSysPos.Low To LargePACSysPos.High
                    If ts.LargePACUnits(lrgPacSysPos).Units.Count > 0 Then
                        outUnits.AddRange(ts.LargePACUnits(lrgPacSysPos).Units)
                    End If
                Next
            End If
            If outUnits.Any Then
                For Each ou As OutdoorUnit In outUnits
                    ' Each option board on each unit is counted once per unit and merged by model
                    ' in the accessories block.
                    For Each vopt As KeyValuePair(Of Integer, FixedOutdoorUnit_Option) In ou.OptionBords
                        AddAcList(UnitPriceObjectKeys.ou_opt1, vopt.Value.Key, vopt.Value.ModelNumberAndName, vopt.Value.Name)
                    Next
                Next
                ' Other outdoor options come as a map from option key to quantity; each key is
                ' looked up in the fixed option data, and a quantity of zero or less adds nothing.
                For Each ou As OutdoorUnit In outUnits
                    For Each c As KeyValuePair(Of FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer)) In ou.Options
                        For Each cc As KeyValuePair(Of Integer, Integer) In c.Value
                            Dim fu As FixedOutdoorUnit_Option = FixedDatas.OutdoorUnit_Options(cc.Key)
                            Dim quantity As Integer = cc.Value
                            If quantity > 0 Then
                                AddAcList(UnitPriceObjectKeys.ou_opt1, fu.Key, fu.ModelNumber, fu.Name, quantity)
                            End If
                        Next
                    Next
                Next
            End If

            ' Indoor units, and the remote controllers, timers and panels attached to them, are
            ' counted only when the system has an indoor unit list.
            If ts.IndoorUnits IsNot Nothing Then
                Dim isSetWiredController As Boolean = False
                Dim controlDevices As New List(Of Object)
                If IsCustomStd(ts) Then
                    Dim currentLCDetailJP As FixedLCDetail_JP = ts.LCDetailsJP
                    If currentLCDetailJP IsNot Nothing Then
                        Dim controller_wired As FixedRemoteController = Nothing
                        Dim controller_wirelessSend As FixedRemoteController = Nothing
                        Dim controller_wirelessRecv As FixedRemoteController = Nothing

                        controller_wired = currentLCDetailJP.GetRMCWired
                        controller_wirelessSend = currentLCDetailJP.GetRMCWlessSend
                        controller_wirelessRecv = currentLCDetailJP.GetRMCWlessRecv

                        If ts.LC_UseWireless Then
                            If controller_wirelessSend IsNot Nothing Then
                                controlDevices.Add(controller_wirelessSend)
                            End If
                            If controller_wirelessRecv IsNot Nothing Then
                                controlDevices.Add(controller_wirelessRecv)
                            End If
                        Else
                            If controller_wired IsNot Nothing Then
                                controlDevices.Add(controller_wired)
                            End If
                        End If
                    End If

                    Dim fixedIuOpt As FixedIndoorUnit_Option = Nothing
                    Dim panelKey As Integer = currentLCDetailJP.PanelKey
                    If FixedDatas.IndoorUnit_Options.Contains(panelKey) Then
                        fixedIuOpt = FixedDatas.IndoorUnit_Options(panelKey)
                        If fixedIuOpt IsNot Nothing Then
                            controlDevices.Add(fixedIuOpt)
                        End If
                    End If
                End If

                For Each iu As IndoorUnit In ts.IndoorUnits.GetIndoorUnits

                    ' Units missing their master or its division are skipped entirely, including
                    ' their accessories and controllers.
                    If iu.Master(False) IsNot Nothing AndAlso iu.MasterDivision IsNot Nothing Then
                        ' A DX kit that is not an LC master is not listed as an indoor unit; its
                        ' controllers and valves from the DX kit detail data go to the DX block
                        ' instead.
                        If iu.IsDxKit AndAlso Not iu.Master(False).isLC Then
                            Dim dkd As FixedDXKit_Detail = FixedDatas.DXKit_Details.GetItem(iu.Master(False).Key)
                            If dkd IsNot Nothing Then
                                ' Controllers use 0 as the sort value so they appear ahead of the
                                ' valves.
                                For Each ctr As FixedDXKit_Detail In dkd.Controllers
                                    AddDxList(UnitPriceObjectKeys.dc, ctr.Key, ctr.ModelName, ctr.TypeName, 0)
                                Next
                                For Each iReg As FixedDXKit_Detail In dkd.Valves
                                    AddDxList(UnitPriceObjectKeys.dc, iReg.Key, iReg.ModelName, iReg.TypeName, iu.Master(False).CapacityCode)
                                Next
                            End If
                        ElseIf ts.IsVRF OrElse ts.isFlexAir Then
                            ' VRF and FlexAir units get a description that starts with their
                            ' capacity. Example: capacity code 2.5 gives "2.5HP " and 3 gives
                            ' "3.0HP ", followed by the type name with line breaks removed.
                            Dim csName As String
                            Dim capText As Decimal = iu.Master(False).CapacityCode
                            csName = capText.ToString("0.0#") & "HP "
                            ' In the UsAc build region the capacity is converted to the TsrRateKw
                            ' unit and followed by that unit's text instead of "HP".
                            If GetBuildRegionKey() = GlobalModule.FirstRegionKeys.UsAc Then
                                capText = _document.UnitSetting.BaseUnitToUnit(PhysicalUnitType.TsrRateKw, iu.Master(False).CapacityCode)
                                csName = capText.ToString("0.0#") & _document.UnitSetting.GetUnitText(PhysicalUnitType.TsrRateKw, False) & " "
                            End If
                            Dim iuModel As String = csName & iu.MasterDivision.TypeName.Replace(Environment.NewLine, "")

                            ' The type name keeps its line breaks as the sort key, while the
                            ' description has them removed.
                            AddIuList(UnitPriceObjectKeys.iu, iu.Master(False).Key, iu.Master(False).ModelName, iuModel, iu.MasterDivision.TypeName, iu.Master(False).CapacityCode)
                        ElseIf Not IsCustomStd(ts) AndAlso Not ts.isLargePAC Then
                            Dim typeName As String = iu.MasterDivision.TypeName.Replace(Environment.NewLine, "")
                            AddIuList(UnitPriceObjectKeys.iu, iu.Master(False).Key, iu.Master(False).ModelName, typeName, typeName, iu.Master(False).CapacityCode)
                        End If

                        ' Accessories are counted unless they are a custom accessory panel for
                        ' this system.
                        For Each ac As FixedIndoorUnit_Option In iu.Accessories
                            If Not ac.IsJpCustomAccPanel(ts) Then
                                AddAcList(UnitPriceObjectKeys.iu_opt, ac.Key, ac.ModelNumber, ac.Name)
                            End If
                        Next

                        ' The two flags hold for one indoor unit only, so each unit can have its
                        ' own group or included controller skipped once.
                        Dim isSetGroupController As Boolean = False
                        Dim isSetIuRemoteController As Boolean = False
                        For Each rcd As FixedRemoteController In iu.RemoteControllers

                            If Not isSetGroupController Then
                                ' A controller can stand in for the group controller only when the
                                ' unit has no included controller, the controller is one of
                                ' controlDevices and the unit is not the group master; such a
                                ' match marks the group controller as set and is not counted.
                                Dim isFoundIuRc As Boolean = iu.Master(False)?.IncludeRemoteController Is Nothing AndAlso controlDevices.Contains(rcd) AndAlso iu.GroupControl <> GroupControlStats.MasterOfGroup

                                If isFoundIuRc Then
                                    isSetGroupController = True
                                    If rcd IsNot iu.Master(False)?.IncludeRemoteController Then
                                        'その他のリモコン（グループ）は追加
                                        Continue For
                                    End If
                                    isSetIuRemoteController = True
                                    '展開済みのiu既定リモコン（グループ）も追加
                                    Continue For
                                End If

                            End If


                            ' The unit's included controller is skipped the first time it appears,
                            ' since it comes with the unit, unless the system is custom and this
                            ' unit is the group master; after that every listed controller becomes
                            ' an accessory row merged by model.
                            If Not isSetIuRemoteController Then
                                If rcd Is iu.Master(False)?.IncludeRemoteController Then
                                    If Not ts.IsCustom OrElse iu.GroupControl <> GroupControlStats.MasterOfGroup Then
                                        '展開済みのiu既定リモコンは追加（アイテムが班員に有り、且つアイテムが班長以外）
                                        isSetIuRemoteController = True
                                        Continue For
                                    End If
                                End If
                            End If

                            ''''''''''''''''
                            '''追加処理
                            ''''''''''''''''
                            AddAcList(UnitPriceObjectKeys.iu_rcd, rcd.Key, rcd.ModelNumber, rcd.Name)
                        Next

                        ' FlexAir stand units also count the first and second remote controllers
                        ' of each inner flex unit.
                        If iu.IsFlexAirStand Then
                            'フレキシエア・ご希望納品のスタンドタイプであれば(リモートコントローラー)
                            For Each flexUnit In iu.FlexAirUnits.Values
                                '一括リモコン
                                If flexUnit.Remocon1st IsNot Nothing Then
                                    AddAcList(UnitPriceObjectKeys.iu_rcd, flexUnit.Remocon1st.Key, flexUnit.Remocon1st.ModelNumber, flexUnit.Remocon1st.Name)
                                End If
                                If flexUnit.Remocon2nd IsNot Nothing Then
                                    AddAcList(UnitPriceObjectKeys.iu_rcd, flexUnit.Remocon2nd.Key, flexUnit.Remocon2nd.ModelNumber, flexUnit.Remocon2nd.Name)
                                End If
                            Next
                        End If

                        ' A wireless sender is normally counted once per indoor unit; the custom
                        ' path uses isSetWiredController, shared across all units of the system,
                        ' to decide which occurrence is counted.
                        If iu.WirelessSender IsNot Nothing Then
                            If IsCustomStd(ts) Then
                                If Not controlDevices.Contains(iu.WirelessSender) Then
                                    AddAcList(UnitPriceObjectKeys.iu_rcd, iu.WirelessSender.Key, iu.WirelessSender.ModelNumber, iu.WirelessSender.Name)
                                Else
                                    If iu.GroupControl = GroupControlStats.MasterOfGroup Then
                                        isSetWiredController = True
                                    End If
                                    If isSetWiredController Then
                                        AddAcList(UnitPriceObjectKeys.iu_rcd, iu.WirelessSender.Key, iu.WirelessSender.ModelNumber, iu.WirelessSender.Name)
                                    Else
                                        isSetWiredController = True
                                    End If
                                End If
                            Else
                                AddAcList(UnitPriceObjectKeys.iu_rcd, iu.WirelessSender.Key, iu.WirelessSender.ModelNumber, iu.WirelessSender.Name)
                            End If
                        End If

                        '変更履歴：20120217 荷重・スケジュールタイマー【案件予算を意識して緊急対応】
                        If iu.ScheduleTimer IsNot Nothing Then
                            AddAcList(UnitPriceObjectKeys.iu_rcd, iu.ScheduleTimer.Key, iu.ScheduleTimer.ModelNumber, iu.ScheduleTimer.Name)
                        End If

                        '天井パネル
                        If iu.Master(False).Panels IsNot Nothing AndAlso iu.Master(False).Panels.Count > 0 Then
                            ' The panel counted is the unit's chosen ceiling panel, else the
                            ' master's default panel, else the first non-null entry in the
                            ' master's panel list.
                            Dim panel As FixedIndoorUnit_Option = iu.CeilingPanel

                            If panel Is Nothing Then
                                panel = iu.Master(False).DefaultPanel
                            End If

                            If panel Is Nothing Then
                                panel = (From row In iu.Master(False).Panels
                                         Select rcd = row.Value
                                         Where rcd IsNot Nothing).FirstOrDefault
                            End If

                            ' A panel that is already one of the system's control devices in a
                            ' custom LC system is left out.
                            If panel IsNot Nothing Then
                                Dim isAdded As Boolean = True

                                If ts.IsLC AndAlso IsCustomStd(ts) AndAlso controlDevices.Contains(panel) Then
                                    isAdded = False
                                End If

                                If isAdded Then
                                    '変更履歴：20120518 天井パネルの追加処理が抜けていたので追加
                                    AddAcList(UnitPriceObjectKeys.iu_opt, panel.Key, panel.ModelNumber, panel.Name)
                                End If
                            End If
                        End If
                    End If
                Next
            End If

            If ts.Ventilators IsNot Nothing Then
                For Each v As Ventilator In ts.Ventilators
                    ' Ventilators sort by their maximum air volume; their accessories, controllers
                    ' and timers go to the accessories block.
                    AddVentiList(UnitPriceObjectKeys.vent, v.Master.Key, v.Master.ModelName, v.MasterDivision.TypeName, v.Master.AirVolumeMax)

                    For Each ac As FixedIndoorUnit_Option In v.Accessories
                        AddAcList(UnitPriceObjectKeys.iu_opt, ac.Key, ac.ModelNumber, ac.Name)
                    Next
                    For Each rcd As FixedRemoteController In v.RemoteControllers
                        AddAcList(UnitPriceObjectKeys.iu_rcd, rcd.Key, rcd.ModelNumber, rcd.Name)
                    Next

                    '変更履歴：20120217 荷重・スケジュールタイマー【案件予算を意識して緊急対応】
                    If v.ScheduleTimer IsNot Nothing Then
                        AddAcList(UnitPriceObjectKeys.iu_rcd, v.ScheduleTimer.Key, v.ScheduleTimer.ModelNumber, v.ScheduleTimer.Name)
                    End If
                Next
            End If

            If ts.ERVKits IsNot Nothing Then
                For Each e As ERVKit In ts.ERVKits
                    ' ERV kits are listed in their own block, and their controllers and timers are
                    ' counted as accessories.
                    AddErvList(UnitPriceObjectKeys.ervkit, e.Master.Key, e.Master.ModelName, e.Master.TypeName)
                    For Each rcd As FixedRemoteController In e.RemoteControllers
                        AddAcList(UnitPriceObjectKeys.iu_rcd, rcd.Key, rcd.ModelNumber, rcd.Name)
                    Next
                    '変更履歴：20120217 荷重・スケジュールタイマー【案件予算を意識して緊急対応】
                    If e.ScheduleTimer IsNot Nothing Then
                        AddAcList(UnitPriceObjectKeys.iu_rcd, e.ScheduleTimer.Key, e.ScheduleTimer.ModelNumber, e.ScheduleTimer.Name)
                    End If
                Next
            End If

            ' Header joints are not counted for large-PAC systems.
            If Not IsCustomStd(ts) AndAlso Not ts.isLargePAC Then
                If ts.HeaderJoints IsNot Nothing Then
                    For Each hj As HeaderJoint In ts.HeaderJoints
                        If hj.Master IsNot Nothing Then
                            AddYjList(UnitPriceObjectKeys.hj, hj.Master.Key, hj.Master.Model, hj.Master.Description)
                        End If
                    Next
                End If
            End If

            ' FlexAir stand units with an inner header add that header to the joints block, even
            ' in large-PAC systems.
            For Each iu As IndoorUnit In From itm In ts.IndoorUnits Where itm.IsFlexAirStand AndAlso itm.FlexAirInnerHeader IsNot Nothing
                AddYjList(UnitPriceObjectKeys.hj, iu.FlexAirInnerHeader.Key, iu.FlexAirInnerHeader.Model, iu.FlexAirInnerHeader.Description)
            Next

            ' Branches that connect outdoor units are counted with quantity 1 each.
            If ts.OuConnectBranches IsNot Nothing Then
                For Each b As Branch In ts.OuConnectBranches
                    If b.Master IsNot Nothing Then
                        AddYjList(UnitPriceObjectKeys.bc, b.Master.Key, b.Master.Model, b.Master.Description)
                    End If
                Next
            End If
            ' DX kit branches arrive with their own counts, which are passed as the quantity.
            If ts.GetDxKitBranches IsNot Nothing Then
                For Each firstDxBranchItemLines As KeyValuePair(Of FixedBranch, Integer) In ts.GetDxKitBranches
                    AddYjList(UnitPriceObjectKeys.bc, firstDxBranchItemLines.Key.Key, firstDxBranchItemLines.Key.Model, firstDxBranchItemLines.Key.Description, firstDxBranchItemLines.Value)
                Next
            End If

            ' Each inner branch of a FlexAir stand unit counts as one.
            For Each iu As IndoorUnit In From itm In ts.IndoorUnits Where itm.IsFlexAirStand AndAlso itm.FlexAirInnerBranch.Any
                For Each flexBranch As FixedBranch In iu.FlexAirInnerBranch
                    AddYjList(UnitPriceObjectKeys.bc, flexBranch.Key, flexBranch.Model, flexBranch.Description, 1)
                Next
            Next

            ' Ordinary branches are skipped for large-PAC systems.
            If Not IsCustomStd(ts) AndAlso Not ts.isLargePAC Then
                If ts.Branches IsNot Nothing Then
                    Dim isLC_BranchKit As Boolean = ts.IsLCBranchKit
                    For Each b As Branch In ts.Branches
                        If b.Master IsNot Nothing Then
                            AddYjList(UnitPriceObjectKeys.bc, b.Master.Key, b.Master.Model, b.Master.Description)
                            ' For an LC branch kit only the first branch with a master is counted,
                            ' so the whole kit is one row entry.
                            If isLC_BranchKit Then
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If

            If ts.FlowSelectors IsNot Nothing Then
                For Each mfs As FlowSelector In ts.FlowSelectors
                    ' A selector feeding a DX kit is replaced by the DX kit's inner selector
                    ' units; otherwise the selector's own master is counted.
                    Dim dxInnerIu As IndoorUnit = mfs.GetDownStreamDx

                    If dxInnerIu Is Nothing Then
                        AddMfsList(UnitPriceObjectKeys.mfs, mfs.Master.Key, mfs.Master.Model, mfs.Master.Description)
                    Else
                        For Each dxInnerFsFixedUnit As FixedFlowSelector In dxInnerIu.GetDxInnerFsUnits
                            AddMfsList(UnitPriceObjectKeys.mfs, dxInnerFsFixedUnit.Key, dxInnerFsFixedUnit.Model, dxInnerFsFixedUnit.Description)
                        Next
                    End If
                Next
            End If

            ' PMV kits without a master or with a blank model name are not counted.
            If ts.PMVKits IsNot Nothing Then
                For Each pmv As PmvKit In ts.PMVKits
                    If pmv.Master IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(pmv.Master.ModelName) Then
                        AddAcList(UnitPriceObjectKeys.pmv, pmv.Master.Key, pmv.Master.ModelName, pmv.Master.Description)
                    End If
                Next
            End If

            ' Shutoff valves with a blank model are skipped together with their options and leak
            ' detectors.
            If ts.ShutoffValves IsNot Nothing Then
                For Each s As ShutoffValve In ts.ShutoffValves
                    If s.Master IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(s.Master.Model) Then
                        AddAcList(UnitPriceObjectKeys.sv, s.Master.Key, s.Master.Model, s.Master.Description)
                        For Each ac As FixedIndoorUnit_Option In s.Options
                            AddAcList(UnitPriceObjectKeys.iu_opt, ac.Key, ac.ModelNumber, ac.Name)
                        Next
                        For Each ld As FixedIndoorUnit_Option In s.LeakDetectors
                            AddAcList(UnitPriceObjectKeys.iu_opt, ld.Key, ld.ModelNumber, ld.Name)
                        Next
                    End If
                Next
            End If

            ' Options and leak detectors of every flow selector are counted, whether or not the
            ' selector itself was replaced by inner DX selector units.
            If ts.FlowSelectors IsNot Nothing Then
                For Each mfs As FlowSelector In ts.FlowSelectors
                    For Each ac As FixedIndoorUnit_Option In mfs.Options
                        AddAcList(UnitPriceObjectKeys.iu_opt, ac.Key, ac.ModelNumber, ac.Name)
                    Next

                    For Each ld As FixedIndoorUnit_Option In mfs.LeakDetectors
                        AddAcList(UnitPriceObjectKeys.iu_opt, ld.Key, ld.ModelNumber, ld.Name)
                    Next
                Next
            End If

            ' Every ball valve adds one row under the same localized title, so all ball valves
            ' merge into one accessory row whose quantity is their count; its price is looked up
            ' by that title as a description.
            If ts.BallValves IsNot Nothing Then
                Dim title As String = GetString("D0001F0230")
                For Each bv As BallValve In ts.BallValves
                    AddAcList(UnitPriceObjectKeys.noneCustom, 0, title, title)
                Next
            End If

            ' Interfaces with a blank model name are skipped, along with their detectors and
            ' options.
            If ts.LeakDetectorIFs IsNot Nothing Then
                For Each ldIf As LeakDetectorIF In ts.LeakDetectorIFs
                    If ldIf.Master IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(ldIf.Master.ModelName) Then

                        AddLdIFList(UnitPriceObjectKeys.iu_opt, ldIf.Master.Key, ldIf.Master.ModelName, ldIf.Master.Description)

                        If ldIf.Master.LeakDetector IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(ldIf.Master.LeakDetector.ModelNumber) Then

                            AddAcList(UnitPriceObjectKeys.iu_opt, ldIf.Master.LeakDetector.Key, ldIf.Master.LeakDetector.ModelNumber, ldIf.Master.LeakDetector.Name)

                        End If
                        For Each ac As FixedIndoorUnit_Option In ldIf.Options
                            AddAcList(UnitPriceObjectKeys.iu_opt, ac.Key, ac.ModelNumber, ac.Name)
                        Next

                    End If
                Next
            End If


            ' Tube lists are fed one after another into AddPlList, which sums lengths per diameter
            ' across all systems.
            If ts.Tubes IsNot Nothing Then
                For Each t As Tube In ts.Tubes
                    AddPlList(UnitPriceObjectKeys.tube, t.Type, t.BasePipes, t.Length)
                Next
            End If

            If ts.OuConnectTubes IsNot Nothing Then
                For Each t As Tube In ts.OuConnectTubes
                    AddPlList(UnitPriceObjectKeys.tube, t.Type, t.BasePipes, t.Length)
                Next
            End If


            ' Large-PAC systems also add the outdoor tubes of each position, from low to high.
            If ts.isLargePAC Then
                For lrgPacSysPos As LargePACSysPos = LargePACSysPos.Low To LargePACSysPos.High
                    If ts.LargePACUnits(lrgPacSysPos).OuTubes.Count > 0 Then
                        For Each t As Tube In ts.LargePACUnits(lrgPacSysPos).OuTubes
                            AddPlList(UnitPriceObjectKeys.tube, t.Type, t.BasePipes, t.Length)
                        Next
                    End If
                Next
            End If
            For Each t As Tube In ts.VerticalTubes
                AddPlList(UnitPriceObjectKeys.tube, t.Type, t.BasePipes, t.Length)
            Next

            '室内ユニット関連配管
            For Each iu As IndoorUnit In ts.IndoorUnits
                ' For DX kits the inner tubes are computed first, so the length totals include the
                ' piping inside the kit.
                If iu.IsDxKit Then
                    '☆インナーBrへの配管長集計(RE用)
                    iu.SetDxInnerTubes(False, 0)
                    ' Each inner tube is copied into a pipe size with suction as the gas size, and
                    ' its own way type decides whether the discharge size counts.
                    For Each tu As IndoorUnit.DxInnerTube In iu.DxDetailTubes.Values
                        Dim tube As Tube.PipeSize = New Tube.PipeSize
                        tube.Gaz = tu.SuctionSize
                        tube.Liquid = tu.LiquidSize
                        tube.Discharge = tu.DischargeSize

                        AddPlList(UnitPriceObjectKeys.tube, tu.WayType, tube, tu.Length)
                    Next
                    '☆
                End If

                ' FlexAir inner tubes are always added as two-way pipes, so only gas and liquid
                ' lengths are counted.
                If iu.IsFlexAirStand Then
                    For Each tu As IndoorUnit.FlexAirTube In iu.FlexAirInnerTubes.Values
                        Dim tube As New Tube.PipeSize
                        tube.Gaz = tu.SuctionSize
                        tube.Liquid = tu.LiquidSize
                        AddPlList(UnitPriceObjectKeys.tube, TubeTypes.twoWays, tube, tu.Length)
                    Next
                End If
            Next

            ' Refrigerant charge and outdoor design temperature rows are added only for systems
            ' that pass checkTS.
            If checkTS(ts, False) Then
                AddTrcaList(ts)
                AddOdtList(ts)
            End If
        Next

        '独自価格項目
        If IsShowPrice Then
            ' Custom price items are taken only when prices are shown.
            For Each customPrice As UnitPricingData In _document.Properties.QuotationData.UnitPricingDatas
                ' Custom items are entries with the custom object key, no master data key and a
                ' non-empty description; GetPrice skips entries without a master data key, so
                ' these entries are never used as unit prices elsewhere.
                If customPrice.objectKey = UnitPriceObjectKeys.noneCustom AndAlso String.IsNullOrEmpty(customPrice.masterDataKey) AndAlso customPrice.description.Length > 0 Then
                    AddCustList(customPrice)
                End If
            Next
        End If

        '集中制御・５種類
        Dim ccList As List(Of FixedCentralController) = CentralControl.GetReportControllerData(_document)
        ' Central controllers come from one document-wide list and are counted once per returned
        ' entry, merged by model number.
        For Each cc As FixedCentralController In ccList
            AddCcdList(UnitPriceObjectKeys.cc, cc.Key, cc.ModelNumber, cc.Name)
        Next

    End Sub

    ''' <summary>
    ''' Counts one outdoor unit or set as a priced row. The anti-corrosion price is used when the
    ''' model text equals the fixed data's anti-corrosion name for that key, which happens when the
    ''' caller built the model with anti-corrosion on.
    ''' </summary>
    Private Sub AddOuList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, ByVal model As String, _
                          ByVal description As String, ByVal capacityCode As Decimal, ByVal ts As TubingSystem)
        Dim itemValue As ItemValue = Nothing
        Dim antiCorrosionFlg As Boolean = False

        If IsCustomStd(ts) Then
            itemValue.model = ts.GetSetNumber
        Else
            itemValue.model = model
        End If
        itemValue.quantity = 1
        If FixedDatas.OutdoorUnits.Contains(key) AndAlso FixedDatas.OutdoorUnits(key).AntiCorrosionName = model Then
            antiCorrosionFlg = True
        End If
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description, antiCorrosionFlg)
        itemValue.isPriceOut = True
        If IsCustomStd(ts) Then
            itemValue.description = description
        Else
            itemValue.description = description
        End If
        ' Outdoor rows sort by capacity code, or by horsepower for large-PAC units.
        itemValue.sortValue = capacityCode
        With _values
            ' A repeated model keeps one row: the quantity is summed and the new entry, with the
            ' latest price, replaces the old one. Example: a second system with the same model
            ' turns quantity 1 into 2.
            If .OuList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .OuList(itemValue.model).quantity
                .OuList(itemValue.model) = itemValue
            Else
                .OuList.Add(itemValue.model, itemValue)
            End If
            ' The same model is also counted in OuForTotalList with quantity 1 per call, so
            ' updateOutdoorUnits adds this set's price once per occurrence.
            Dim itemValuees As ItemValue = New ItemValue
            itemValuees.model = itemValue.model
            itemValuees.quantity = 1
            itemValuees.unitPrice = itemValue.unitPrice
            Dim key2 As String = itemValuees.model
            If .OuForTotalList.ContainsKey(key2) Then
                itemValuees.quantity = itemValuees.quantity + .OuForTotalList(key2).quantity
                .OuForTotalList(key2) = itemValuees
            Else
                .OuForTotalList.Add(key2, itemValuees)
            End If

        End With

    End Sub
    ''' <summary>
    ''' Counts each physical unit of a set as an unpriced row, then counts the set once in
    ''' OuForTotalList at the set price.
    ''' </summary>
    Private Sub AddOuList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal setOu As FixedOutdoorUnit, ByVal ous As OutdoorUnits, ByVal ts As TubingSystem)
        With _values
            Dim antiCorrosionFlg As Boolean = False
            For Each ou As OutdoorUnit In ous
                Dim antiCorrosion As Boolean = ou.AntiCorrosion
                Dim heavyAntiCorrosion As Boolean = ou.HeavyAntiCorrosion
                Dim itemValue As ItemValue = New ItemValue

                ' Overwritten on every unit, so the set price below uses the anti-corrosion flag
                ' of the last unit in the list.
                antiCorrosionFlg = antiCorrosion

                If IsCustomStd(ts) Then
                    itemValue.model = ts.GetSetNumber
                    itemValue.description = ou.Master.Division.DivisionName
                Else
                    itemValue.model = ou.GetModelName()
                    itemValue.description = ou.Master.Division.DivisionName
                End If

                itemValue.quantity = 1
                ' Unit rows start without a price, but a model that already has a priced row keeps
                ' that price and its price flag, so a combined row and unit rows with the same
                ' model still print one price.
                itemValue.isPriceOut = False
                itemValue.sortValue = ou.Master.CapacityCode

                If .OuList.ContainsKey(itemValue.model) Then
                    itemValue.quantity = itemValue.quantity + .OuList(itemValue.model).quantity
                    itemValue.unitPrice = .OuList(itemValue.model).unitPrice
                    If .OuList(itemValue.model).isPriceOut Then
                        itemValue.isPriceOut = True
                    End If
                    .OuList(itemValue.model) = itemValue
                Else
                    .OuList.Add(itemValue.model, itemValue)
                End If
            Next

            ' One total entry per call, at the set model and the set price.
            Dim ouForTotalList As New ItemValue
            ouForTotalList.model = setOu.ModelName(antiCorrosionFlg)
            ouForTotalList.quantity = 1
            ouForTotalList.unitPrice = GetPrice(objKey, setOu.Key.ToString, setOu.Division.DivisionName, antiCorrosionFlg)
            ' The key is the model, a tab, then the price text, so the same model at two different
            ' prices stays in separate entries and each is charged at its own price.
            Dim key As String = ouForTotalList.model + vbTab + ouForTotalList.unitPrice.ToString
            If .OuForTotalList.ContainsKey(key) Then
                ouForTotalList.quantity = ouForTotalList.quantity + .OuForTotalList(key).quantity
                .OuForTotalList(key) = ouForTotalList
            Else
                .OuForTotalList.Add(key, ouForTotalList)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Counts one indoor unit row; merging by model sums quantities and the newest call's price and
    ''' description replace the older ones.
    ''' </summary>
    Private Sub AddIuList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, _
                          ByVal model As String, ByVal description As String, ByVal typeName As String, ByVal capacityCode As Decimal)
        Dim itemValue As ItemValue = Nothing

        itemValue.model = model
        itemValue.quantity = 1
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description)
        itemValue.description = description
        ' The row sorts by type name first and capacity second in updateIndoorUnits.
        itemValue.stringSortValue = typeName
        itemValue.sortValue = capacityCode

        With _values
            If .IuList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .IuList(itemValue.model).quantity
                .IuList(itemValue.model) = itemValue
            Else
                .IuList.Add(itemValue.model, itemValue)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Counts one DX kit controller or valve, merged by model, with capacity as the sort value.
    ''' </summary>
    Private Sub AddDxList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, _
                          ByVal model As String, ByVal description As String, ByVal capacityCode As Decimal)
        Dim itemValue As ItemValue = Nothing

        itemValue.model = model
        itemValue.quantity = 1
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description)
        itemValue.description = description
        itemValue.sortValue = capacityCode

        With _values
            If .DxList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .DxList(itemValue.model).quantity
                .DxList(itemValue.model) = itemValue
            Else
                .DxList.Add(itemValue.model, itemValue)
            End If
        End With

    End Sub


    ''' <summary>
    ''' 全熱交換器セットデータを出力します
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="model"></param>
    ''' <param name="description"></param>
    ''' <param name="airVolumeMax">displacement</param>
    ''' <remarks>DBデータ(ventilator)からのみ</remarks>
    Private Sub AddVentiList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, _
                          ByVal model As String, ByVal description As String, ByVal airVolumeMax As Decimal)
        ' Counts one ventilator, merged by model, sorted by maximum air volume.
        Dim itemValue As ItemValue = Nothing

        itemValue.model = model
        itemValue.quantity = 1
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description)
        itemValue.description = description
        itemValue.sortValue = airVolumeMax

        With _values
            If .VentiList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .VentiList(itemValue.model).quantity
                .VentiList(itemValue.model) = itemValue
            Else
                .VentiList.Add(itemValue.model, itemValue)
            End If
        End With
    End Sub


    ''' <summary>
    ''' 全熱交換器用コントロールデータを出力します
    ''' </summary>
    ''' <param name="key"></param>
    ''' <param name="model"></param>
    ''' <param name="description"></param>
    ''' <remarks>DBデータ(ervkit)からのみ</remarks>
    Private Sub AddErvList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, _
                          ByVal model As String, ByVal description As String)
        ' Counts one ERV kit, merged by model; there is no sort value because the block prints
        ' unsorted.
        Dim itemValue As ItemValue = Nothing

        itemValue.model = model
        itemValue.quantity = 1
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description)
        itemValue.description = description

        With _values
            If .ErvList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .ErvList(itemValue.model).quantity
                .ErvList(itemValue.model) = itemValue
            Else
                .ErvList.Add(itemValue.model, itemValue)
            End If
        End With
    End Sub

    ''' <summary>
    ''' ヘッダージョイント・接続分岐配管(Yジョイント)を出力します
    ''' </summary>
    ''' <remarks>ヘッダージョイントは室内ユニット（フレキシエア)　接続分岐配管は室内ユニット</remarks>
    Private Sub AddYjList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, _
                          ByVal model As String, ByVal description As String, Optional ByVal quantity As Integer = 1)
        ' Takes a quantity so that DX kit branches can add their counted number at once; merging
        ' adds it to the existing quantity.
        Dim itemValue As ItemValue = Nothing

        itemValue.model = model
        itemValue.quantity = quantity
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description)
        itemValue.description = description


        With _values
            If .YjList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .YjList(itemValue.model).quantity
                .YjList(itemValue.model) = itemValue
            Else
                .YjList.Add(itemValue.model, itemValue)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Counts one multi-flow selector, merged by model.
    ''' </summary>
    Private Sub AddMfsList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, _
                          ByVal model As String, ByVal description As String)
        Dim itemValue As ItemValue = Nothing

        itemValue.model = model
        itemValue.quantity = 1
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description)
        itemValue.description = description

        With _values
            If .MfsList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .MfsList(itemValue.model).quantity
                .MfsList(itemValue.model) = itemValue
            Else
                .MfsList.Add(itemValue.model, itemValue)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Counts one leak detector interface, merged by model.
    ''' </summary>
    Private Sub AddLdIFList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, _
                          ByVal model As String, ByVal description As String)
        Dim itemValue As ItemValue = Nothing

        itemValue.model = model
        itemValue.quantity = 1
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description)
        itemValue.description = description


        With _values
            If .LdIFList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .LdIFList(itemValue.model).quantity
                .LdIFList(itemValue.model) = itemValue
            Else
                .LdIFList.Add(itemValue.model, itemValue)
            End If
        End With

    End Sub
    ''' <summary>
    ''' Unlike the other Add helpers, a repeated model keeps the first unit price found and only the
    ''' quantity grows, so a later lookup with a different object key cannot change an accessory's
    ''' price.
    ''' </summary>
    Private Sub AddAcList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, _
                          ByVal model As String, ByVal description As String, Optional ByVal quantity As Integer = 1)
        Dim itemValue As ItemValue = Nothing

        itemValue.model = model
        itemValue.quantity = quantity
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description)
        itemValue.description = description


        With _values
            If .AcList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .AcList(itemValue.model).quantity
                itemValue.unitPrice = .AcList(itemValue.model).unitPrice
                .AcList(itemValue.model) = itemValue
            Else
                .AcList.Add(itemValue.model, itemValue)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Quantity is converted to Decimal so fractional quantities keep their value in the price
    ''' calculation.
    ''' </summary>
    Private Sub AddCustList(unitPricingData As UnitPricingData)
        Dim itemValue As New CustomItemValue

        itemValue.description = unitPricingData.description
        itemValue.quantity = CDec(unitPricingData.quantity)
        itemValue.unitPrice = unitPricingData.price

        With _values
            ' The key is the current count plus one, which gives 1, 2, 3 in order; equal
            ' descriptions become separate rows.
            .CustList.Add(.CustList.Count + 1, itemValue)
        End With
    End Sub

    ''' <summary>
    ''' Counts one central control device, merged by model.
    ''' </summary>
    Private Sub AddCcdList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal key As Integer, _
                           ByVal model As String, ByVal description As String)
        Dim itemValue As ItemValue = Nothing

        itemValue.model = model
        itemValue.quantity = 1
        itemValue.unitPrice = GetPrice(objKey, key.ToString, description)
        itemValue.description = description

        With _values
            If .CcdList.ContainsKey(itemValue.model) Then
                itemValue.quantity = itemValue.quantity + .CcdList(itemValue.model).quantity
                .CcdList(itemValue.model) = itemValue
            Else
                .CcdList.Add(itemValue.model, itemValue)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Splits a tube into up to three diameter rows, adding the same length to each non-zero
    ''' diameter; discharge counts only for tubes that are not two-way. Example: a 10-length tube
    ''' with gas 12.7 and liquid 6.35 adds 10 to both rows, and a later 5-length tube with liquid
    ''' 12.7 makes the 12.7 row total 15, with gas 10 and liquid 5.
    ''' </summary>
    Private Sub AddPlList(ByVal objKey As GlobalModule.UnitPriceObjectKeys, ByVal pipeType As GlobalModule.TubeTypes, ByVal pipeSize As Tube.PipeSize, ByVal length As Decimal)
        With _values
            ' A zero diameter means that side is absent.
            If pipeSize.Gaz <> 0 Then
                Dim itemValue As New PipingLengthItemValue
                itemValue.pipeDiameter = FixedDatas.GetPipeDiameterText(_document, pipeSize.Gaz, False)
                itemValue.totalLength = length
                itemValue.gasSide = length

                ' The price is looked up through the piping diameter key; a diameter not in the
                ' fixed data gives key 0.
                itemValue.unitPrice = GetPrice(objKey, GetPipingKey(pipeSize.Gaz).ToString, "")

                ' The new entry carries only this tube's side, so the previous totals of all three
                ' sides are added in before it replaces the old one.
                If .PlList.ContainsKey(pipeSize.Gaz) Then
                    itemValue.totalLength += .PlList(pipeSize.Gaz).totalLength
                    itemValue.gasSide += .PlList(pipeSize.Gaz).gasSide
                    itemValue.dischargeSide += .PlList(pipeSize.Gaz).dischargeSide
                    itemValue.liquidSize += .PlList(pipeSize.Gaz).liquidSize

                    .PlList(pipeSize.Gaz) = itemValue
                Else
                    .PlList.Add(pipeSize.Gaz, itemValue)
                End If
            End If
            If pipeSize.Liquid <> 0 Then
                Dim itemValue As New PipingLengthItemValue
                itemValue.pipeDiameter = FixedDatas.GetPipeDiameterText(_document, pipeSize.Liquid, False)
                itemValue.totalLength = length
                itemValue.liquidSize = length

                itemValue.unitPrice = GetPrice(objKey, GetPipingKey(pipeSize.Liquid).ToString, "")

                If .PlList.ContainsKey(pipeSize.Liquid) Then
                    itemValue.totalLength += .PlList(pipeSize.Liquid).totalLength
                    itemValue.gasSide += .PlList(pipeSize.Liquid).gasSide
                    itemValue.dischargeSide += .PlList(pipeSize.Liquid).dischargeSide
                    itemValue.liquidSize += .PlList(pipeSize.Liquid).liquidSize

                    .PlList(pipeSize.Liquid) = itemValue
                Else
                    .PlList.Add(pipeSize.Liquid, itemValue)
                End If
            End If
            ' Two-way tubes never count discharge, even when a discharge size is set.
            If pipeType <> TubeTypes.twoWays AndAlso pipeSize.Discharge <> 0 Then
                Dim itemValue As New PipingLengthItemValue
                itemValue.pipeDiameter = FixedDatas.GetPipeDiameterText(_document, pipeSize.Discharge, False)
                itemValue.totalLength = length
                itemValue.dischargeSide = length

                itemValue.unitPrice = GetPrice(objKey, GetPipingKey(pipeSize.Discharge).ToString, "")

                If .PlList.ContainsKey(pipeSize.Discharge) Then
                    itemValue.totalLength += .PlList(pipeSize.Discharge).totalLength
                    itemValue.gasSide += .PlList(pipeSize.Discharge).gasSide
                    itemValue.dischargeSide += .PlList(pipeSize.Discharge).dischargeSide
                    itemValue.liquidSize += .PlList(pipeSize.Discharge).liquidSize

                    .PlList(pipeSize.Discharge) = itemValue
                Else
                    .PlList.Add(pipeSize.Discharge, itemValue)
                End If
            End If
        End With
    End Sub


    ''' <summary>
    ''' Adds two rows per system: the initial charge, with no quantity or price so its price cell
    ''' shows zero, and the additional charge, priced per unit of mass; then adds the system's full
    ''' charge to the matching total.
    ''' </summary>
    Private Sub AddTrcaList(ByVal ts As TubingSystem)

        ' Large-PAC systems list one row pair per split refrigerant part, so they use their own
        ' routine.
        If ts.isLargePAC Then
            AddLargePacTrcaList(ts)
            Exit Sub
        End If

        Dim setOu As FixedOutdoorUnit = Nothing

        If ts.SetOutdoorUnit IsNot Nothing Then
            setOu = ts.SetOutdoorUnit
        ElseIf ts.OutdoorUnits IsNot Nothing AndAlso ts.OutdoorUnits.Count > 0 Then
            setOu = ts.OutdoorUnits.ItemAt(0).Master
        ElseIf ts.isLargePAC Then
            setOu = ts.LargePACDetail.OutdoorUnit
        End If

        Dim total As Double = ts.AdditionalChargeAmount(True)
        Dim additional As Double = ts.AdditionalChargeAmount(False)
        ' Example: a full charge of 12.5 and an additional charge of 4.0 give an initial charge of
        ' 8.5, a priced row for 4.0 and 12.5 added to the block total.
        Dim initial As Double = total - additional

        With _values
            Dim itemValue As New TotalRefrigerantChargeAmountItemValue

            itemValue.refrigerant = GetString("D0019F0003")
            itemValue.amount = _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.MassOrWeight, initial, False, False)
            itemValue.description = GetString("D0059F0003")
            ' The outdoor model is kept as remarks, which are printed only in the remarks layout.
            itemValue.remarks = setOu.ModelName

            ' R32 systems go to the second block, while every other refrigerant shares the first.
            If ts.RefrigerantTypeROM = RefrigerantTypeKeys.r32 Then
                .TrcaListR32.Add(itemValue)
            Else
                .TrcaList.Add(itemValue)
            End If
        End With

        With _values
            Dim itemValue As New TotalRefrigerantChargeAmountItemValue

            GetTSPrice(UnitPriceObjectKeys.iu_opt, ts.Key)

            itemValue.refrigerant = GetString("D0059F0004")
            itemValue.amount = _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.MassOrWeight, additional, False, False)
            ' The additional mass is the quantity, so the row price is mass times the system's
            ' unit price, with markup.
            itemValue.quantity = CDec(additional)
            itemValue.unitPrice = GetTSPrice(UnitPriceObjectKeys.iu_opt, ts.Key)
            itemValue.description = GetString("D0059F0005")

            If ts.RefrigerantTypeROM = RefrigerantTypeKeys.r32 Then
                .TrcaListR32.Add(itemValue)
            Else
                .TrcaList.Add(itemValue)
            End If
        End With

        With _values
            ' The block total adds the full charge, initial plus additional, not only the listed
            ' additional amount.
            If ts.RefrigerantTypeROM = RefrigerantTypeKeys.r32 Then
                .TotalAmountR32 += total
            Else
                .TotalAmount += total
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds an outdoor-unit row and an additional-charge row for each split refrigerant part,
    ''' always into the first block.
    ''' </summary>
    Private Sub AddLargePacTrcaList(ByVal ts As TubingSystem)
        If Not ts.isLargePAC Then
            Exit Sub
        End If
        ' Only the first part's pair is priced; later pairs get hidePrice so the system's charge
        ' is priced once.
        Dim firstLergPacRef As Boolean = True
        For Each data As LargePAC_SplitRefInfo In ts.GetLargePac_SplitRefInfo
            With _values
                Dim itemValue As New TotalRefrigerantChargeAmountItemValue

                itemValue.refrigerant = data.CaptionOU  '冷媒
                itemValue.amount = _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.MassOrWeight, data.OuInithiaiCharge, False, False)    '初期充填量
                itemValue.hidePrice = Not firstLergPacRef
                itemValue.description = data.DescriptOU    '説明
                itemValue.remarks = data.OuModelName   '備考

                .TrcaList.Add(itemValue)
                .TotalAmount += data.OuInithiaiCharge
            End With

            With _values
                Dim itemValue As New TotalRefrigerantChargeAmountItemValue

                itemValue.refrigerant = data.CaptionAddRef   '冷媒
                itemValue.amount = _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.MassOrWeight, data.AddCharge, False, False)       '初期充填量
                itemValue.hidePrice = Not firstLergPacRef
                ' The first part carries the whole system's additional charge as its quantity, so
                ' one row prices the additional refrigerant of all parts together.
                If firstLergPacRef Then
                    itemValue.quantity = ts.AdditionalChargeAmount(False)
                    itemValue.unitPrice = GetTSPrice(UnitPriceObjectKeys.iu_opt, ts.Key)
                End If

                itemValue.description = data.DescriptAddRef    '説明

                .TrcaList.Add(itemValue)
                ' The block total sums each part's initial and added charge.
                .TotalAmount += data.AddCharge
            End With
            firstLergPacRef = False
        Next
    End Sub

    ''' <summary>
    ''' Cooling uses the dry-bulb value and heating the wet-bulb value of the system's outdoor
    ''' design condition.
    ''' </summary>
    Private Sub AddOdtList(ByVal ts As TubingSystem)
        Dim itemValue As OutdoorDesignTemperatureItemValue = Nothing
        itemValue.System = ts.SystemName
        itemValue.CoolingTemperature = _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Temperature, ts.OuterDesignCondition.DB.Cooling, False, False)
        itemValue.HeatingTemperature = _document.UnitSetting.BaseUnitToUnitWithUnitText(PhysicalUnitType.Temperature, ts.OuterDesignCondition.WB.Heating, False, False)

        With _values
            ' When two systems share a name, the first one's temperatures are kept.
            If Not .OdtList.ContainsKey(itemValue.System) Then
                .OdtList.Add(itemValue.System, itemValue)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Finds the fixed-data key whose diameter equals the given one by scanning every entry, and
    ''' returns 0 when none matches.
    ''' </summary>
    Private Function GetPipingKey(ByVal diameter As Decimal) As Integer
        For Each key As Integer In FixedDatas.Piping_Diameters.Keys
            If FixedDatas.Piping_Diameters(key).Diameter = diameter Then
                Return key
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Returns the matching unit price, or zero when prices are hidden or nothing matches; the loop
    ''' does not stop at a match, so the last matching entry wins.
    ''' </summary>
    Private Function GetPrice(ByVal objectTypeKey As GlobalModule.UnitPriceObjectKeys, _
                              ByVal masterDataKey As String, ByVal description As String, Optional ByVal antiCorrosion As Boolean = False) As Decimal
        Dim p As Decimal = 0.0

        If IsShowPrice = True Then
            For Each itm As UnitPricingData In _document.Properties.QuotationData.UnitPricingDatas
                ' Entries without a master data key are never used here, so custom price items
                ' only appear through AddCustList.
                If itm.masterDataKey Is Nothing OrElse itm.masterDataKey.Length = 0 Then
                    'masterDataKeyがないのは旧バージョン対応で無視
                ElseIf objectTypeKey = GlobalModule.UnitPriceObjectKeys.noneCustom Then
                    'カスタムアイテムは項目名称で判定
                    If itm.objectKey = objectTypeKey AndAlso itm.description = description Then
                        ' Custom items match by description, since they have no master data of
                        ' their own.
                        p = If(antiCorrosion, itm.antiCorrosionPrice, itm.price)
                    End If
                Else
                    ' Other items match on object type and master data key; the anti-corrosion
                    ' flag chooses between the two stored prices.
                    If itm.objectKey = objectTypeKey AndAlso itm.masterDataKey = masterDataKey Then
                        p = If(antiCorrosion, itm.antiCorrosionPrice, itm.price)
                    End If
                End If
            Next
        End If

        Return p
    End Function

    ''' <summary>
    ''' Looks up a price attached to a whole tubing system, used for the additional refrigerant
    ''' charge; the first matching entry wins.
    ''' </summary>
    Private Function GetTSPrice(ByVal objectTypeKey As GlobalModule.UnitPriceObjectKeys, _
                                ByVal tsDataKey As Integer) As Decimal
        If IsShowPrice = False Then Return 0.0

        For Each itm As UnitPricingData In _document.Properties.QuotationData.UnitPricingDatas
            ' The entry must have a master data key, the given object type and this system's key.
            If Not itm.masterDataKey Is Nothing AndAlso _
                    itm.masterDataKey.Length > 0 AndAlso _
                    itm.objectKey = objectTypeKey AndAlso _
                    itm.tubingSystemKey = tsDataKey Then
                Return itm.price
            End If
        Next
        Return 0.0
    End Function

    ''' <summary>
    ''' Applies the quotation markup and rounds to the currency's decimal places. Example: quantity
    ''' 2, price 1500 and markup 10 give a rate of 1.1 and a total of 3300; a zero quantity or price
    ''' returns 0 without rounding.
    ''' </summary>
    Private Function GetMarkupTotal(ByVal quantity As Decimal, ByVal price As Decimal) As Decimal
        Dim total As Decimal = 0

        If quantity <> 0 AndAlso price <> 0 Then
            ' The markup is a percentage, so 10 becomes a rate of 1.1 and 0 leaves the price
            ' unchanged.
            Dim rate As Decimal = 1 + _document.Properties.QuotationData.MarkUp / 100
            total = ConvertValue.Round(quantity * price * rate, _document.UnitSetting.CurrencyDecimal)
        End If

        Return total
    End Function

End Class
