' Builds one report worksheet for a single tubing system. The sheet holds a bill of materials with
' optional prices, piping lengths by diameter, refrigerant charge rows, outdoor design
' temperatures, electrical data and notes. getValues first collects everything from the model into
' the _values structure, and the Add*List helpers merge repeated models into summed quantities.
' Each update* section then asks the base class for row offsets sized from those counts and writes
' cells only in Output mode. The same pipeline runs in PageCnt mode to count pages without writing
' values, and GetPageCnt caches that count. Prices are summed into _values.TotalPrice while
' sections write, so the grand total section must run after every priced section.
Option Explicit On
Imports Belnedex.ExBook
Imports VALVIRIO.SystemDrawing.Model

Public Class ReportSheetOf_07
    Inherits ReportSheet

    ''' <summary>
    ''' When False, setLayout merges the remarks column into the description cells and setSheetTitle
    ''' leaves the remarks header blank. When True, refrigerant rows that have remarks get them
    ''' written in bold in their own column.
    ''' </summary>
    Private outputRefRemarks As Boolean = False

    ''' <summary>
    ''' Passed to InitializeSheet as the page row count. setOutOfSpec steps by the base PageRowCnt
    ''' when it places one image per page.
    ''' </summary>
    Private Const _PageRowCnt As Integer = 62
    ''' <summary>
    ''' Header row count handed to InitializeSheet together with _PageRowCnt.
    ''' </summary>
    Private Const _HeadRowCnt As Integer = 5

    ''' <summary>
    ''' Gates every price path. When False, GetPrice and GetTSPrice return 0, no price cells are
    ''' written and the grand total row is not requested. In Output mode, setHidePriceHeader also
    ''' blanks the price column headers. It is False until a caller sets it, because
    ''' isShowPriceValue starts False.
    ''' </summary>
    Public Property IsShowPrice As Boolean
        Set(ByVal value As Boolean)
            isShowPriceValue = value
        End Set
        Get
            Return isShowPriceValue
        End Get
    End Property

    ''' <summary>
    ''' Creates the sheet for one tubing system and fixes its names. Nothing is read from the
    ''' system's equipment here; that happens in getValues on each update.
    ''' </summary>
    Public Sub New(document As Model.Document, ts As Model.TubingSystem, pageNumber As EC.PageNumber)
        MyBase.New(document, pageNumber)

        ' The system is added to the base list before Me.TubingSystem is read below, so every
        ' later TubingSystem access in this constructor depends on this line running first.
        _tsList.Add(ts)

        Me.BaseSheetName = GetSheetName(7)

        ' The title's reference resource key keeps this default unless the system text is exactly
        ' "Ventilators" or "ERV". Any other text, including a different casing, keeps the default.
        Dim RefBookNum As String = GetString("D0030F0008")
        Select Case Me.TubingSystem.Text
            Case "Ventilators"
                RefBookNum = GetString("D0096F0015")
            Case "ERV"
                RefBookNum = GetString("D0096F0016")
        End Select
        ' GetTitleName receives the sheet number and the chosen key. updateExcelSheet later writes
        ' the resulting TitleName into the title cell in Output mode.
        GetTitleName(7, RefBookNum)
        ' Places this sheet after the sheet named for number 14.
        Me.InsertAfterSheetName = GetSheetName(14)      '>> #4777 2023.3.17
        ' Index and sub-index use the trimmed display text. The sheet name joins the same text and
        ' a resource string with an underscore, so display text " A-1 " gives index "A-1" and a
        ' sheet name starting "A-1_".
        Me.IndexName = Me.TubingSystem.DisplayText.Trim
        Me.SubIndexName = Me.TubingSystem.DisplayText.Trim & " " & GetString("D0059F0000").Trim
        Me._sheetName = Me.TubingSystem.DisplayText.Trim & "_" & GetString("D0059F0000").Trim
    End Sub

    ''' <summary>
    ''' Full output pass. It sets Output mode first so every section writes cells, merges the layout
    ''' cells, fills the header labels and then writes the data. It returns False when checkTS
    ''' rejects the system.
    ''' </summary>
    Public Overrides Function UpdateSheet(exSheet As EC.ExSheet) As Boolean
        Me.Mode = Modes.Output
        setLayout(exSheet)
        setSheetTitle(exSheet)
        Return updateExcelSheet(exSheet)
    End Function

    ''' <summary>
    ''' Returns the cached page count unless a recount is forced or no count exists yet (-1). A
    ''' recount runs the whole pipeline in PageCnt mode, where sections request rows but skip value
    ''' writes. Mode stays PageCnt afterwards; UpdateSheet sets Output again before writing.
    ''' </summary>
    Public Overrides Function GetPageCnt(exSheet As EC.ExSheet, Optional isReacquire As Boolean = False) As Integer
        If isReacquire OrElse Me.PrePageCnt = -1 Then
            ' Mode must be set before updateExcelSheet, because every section checks it to decide
            ' whether to write values.
            Me.Mode = Modes.PageCnt
            If Me.updateExcelSheet(exSheet) Then
                ' PageCnt is whatever the base class computed during the pass. It is copied so
                ' later calls return it without running the pipeline again.
                Me.PrePageCnt = Me.PageCnt
                Return Me.PrePageCnt
            Else
                ' Resetting to -1 keeps a failure from being cached, so the next call retries, and
                ' 0 pages is reported meanwhile.
                Me.PrePageCnt = -1
                Return 0
            End If
        Else
            Return Me.PrePageCnt
        End If
    End Function

    ''' <summary>
    ''' Shared body for both modes. getValues rebuilds _values from scratch, which also resets
    ''' TotalPrice to 0, so repeated calls never double the totals. The offset requests inside each
    ''' section run in both modes; only the cell writes are limited to Output mode.
    ''' </summary>
    Private Function updateExcelSheet(exSheet As EC.ExSheet) As Boolean
        ' A system that fails checkTS produces no sheet content, and GetPageCnt turns this False
        ' into zero pages.
        If Not Me.checkTS(Me.TubingSystem, True) Then
            Return False
        End If
        ' Must run before InitializeSheet and before every section, because each section sizes its
        ' offsets from the counts in _values.
        Me.getValues()
        ' After the sheet is initialized, the sections run in a fixed order. Each priced section
        ' adds its line totals to _values.TotalPrice as it writes, so updateTotalPrice must stay
        ' after updateTotalRefrigerantChargeAmount. setOutOfSpec reads PageCnt, so it follows
        ' every section that requests rows.
        Me.InitializeSheet(exSheet, _PageRowCnt, _HeadRowCnt, False)
        ' 書式設定
        setHidePriceHeader(exSheet)

        '>> #3140 2021.02.17
        'タイトルシート
        If Mode = Modes.Output Then
            ' Title and system name are written only in Output mode; the page-count pass never
            ' touches them.
            exSheet.SetValue(Ckey.Title, TitleName)
            '>> #3175 2021.03.04
            exSheet.SetValue(Ckey.System, _values.SystemName)
            '<< #3175
        End If
        '<< #3140

        '室外ユニット
        updateOutdoorUnits(exSheet)
        '室内ユニット
        updateIndoorUnits(exSheet)
        'DＸキット
        updateDXKitItems(exSheet)
        '全熱交ベンチレータ
        updateVentilators(exSheet)
        '全熱交給気ユニット
        updateERVControlInterfaces(exSheet)
        'Y分岐
        updateYJoints(exSheet)
        '冷媒分岐
        updateMultiFlowSelectors(exSheet)
        '漏洩検知担当
        updateLeakDetectorIFs(exSheet)
        'アクセサリー類
        updateAccessories(exSheet)
        '配管部材列
        updatePipingLength(exSheet)
        '冷媒チャージ量合計
        updateTotalRefrigerantChargeAmount(exSheet)
        '価格
        updateTotalPrice(exSheet)

        '室外設計条件
        updateOutdoorDesignTemperature(exSheet)
        '電気情報(ALL)
        '室外ユニット
        updateElectronicInformationOutdoorUnits(exSheet)
        '室内ユニット
        updateElectronicInformationIndoorUnits(exSheet)
        '全熱交換器ベンチレーター
        updateElectronicInformationVentilators(exSheet)
        '全熱交給気ユニット
        updateElectronicInformationERVControlInterfaces(exSheet)


        'メモ 
        '>>> #3387 2021.08.18
        updateNotes(exSheet)
        '<<< #3387

        '範囲外・エラー
        setOutOfSpec(exSheet)

        '終了処理
        Me.FinalizeSheet(exSheet)

        ' Reaching this point means the system passed checkTS; the section methods have no failure
        ' path of their own.
        Return True
    End Function
    ''' <summary>
    ''' Merges two horizontal ranges that end one column past the remarks column: the header row of
    ''' the refrigerant block and the description row of its data. With outputRefRemarks False the
    ''' merge starts at the description column, so the description spans the remarks column. With
    ''' True it starts at the remarks column, so the remarks get the wide cell.
    ''' </summary>
    Private Sub setLayout(ByVal exSheet As EC.ExSheet)

        Dim col As Integer
        Dim row As Integer

        If outputRefRemarks = False Then
            col = exSheet.GetCol(TitleCkey.Title095)
        Else
            col = exSheet.GetCol(TitleCkey.Title098)
        End If

        ' For example, if Title098 sits in column 10, the merge ends at column 11 in either mode;
        ' only the starting column changes.
        Dim col_end As Integer = exSheet.GetCol(TitleCkey.Title098) + 1
        row = exSheet.GetRow(TitleCkey.Title095)
        exSheet.JointCell(col, row, col_end, row)


        If outputRefRemarks = False Then
            col = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountDescription)
        Else
            col = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountRemarks)
        End If

        ' The data row follows the same rule, using the row of the description key.
        col_end = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountRemarks) + 1
        row = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountDescription)
        exSheet.JointCell(col, row, col_end, row)
    End Sub

    ''' <summary>
    ''' Backing field of IsShowPrice; it stays False until a caller sets the property.
    ''' </summary>
    Private isShowPriceValue As Boolean
    ''' <summary>
    ''' Header label cells. Each member's value equals the digits in its name, and setSheetTitle
    ''' fills one localized label into each. The sheet resolves members to cells through GetCol and
    ''' GetRow.
    ''' </summary>
    Private Enum TitleCkey
        Title011 = 11 : Title021 = 21 : Title161 = 161 : Title031 = 31 : Title041 = 41 : Title051 = 51 : Title061 = 61 : Title171 = 171 : Title071 = 71 : Title081 = 81 : Title091 = 91 : Title101 = 101 : Title111 = 111 : Title121 = 121 : Title131 = 131 : Title141 = 141 : Title151 = 151
        Title012 = 12 : Title022 = 22 : Title162 = 162 : Title032 = 32 : Title042 = 42 : Title052 = 52 : Title062 = 62 : Title172 = 172 : Title072 = 72 : Title082 = 82 : Title092 = 92 : Title102 = 102 : Title112 = 112 : Title122 = 122 : Title132 = 132 : Title142 = 142
        Title013 = 13 : Title023 = 23 : Title163 = 163 : Title033 = 33 : Title043 = 43 : Title053 = 53 : Title063 = 63 : Title173 = 173 : Title073 = 73 : Title083 = 83 : Title093 = 93 : Title103 = 103 : Title113 = 113 : Title123 = 123 : Title133 = 133 : Title143 = 143
        Title014 = 14 : Title024 = 24 : Title164 = 164 : Title034 = 34 : Title044 = 44 : Title054 = 54 : Title064 = 64 : Title174 = 174 : Title074 = 74 : Title084 = 84 : Title094 = 94 : Title104 = 104 : Title114 = 114 : Title124 = 124 : Title134 = 134 : Title144 = 144
        Title015 = 15 : Title025 = 25 : Title165 = 165 : Title035 = 35 : Title045 = 45 : Title055 = 55 : Title065 = 65 : Title175 = 175 : Title075 = 75 : Title085 = 85 : Title095 = 95 : Title105 = 105 : Title115 = 115 : Title125 = 125 : Title135 = 135 : Title145 = 145
                              Title086 = 86 : Title096 = 96 : Title106 = 106 : Title116 = 116 : Title126 = 126
                              Title087 = 87 : Title097 = 97 : Title107 = 107 : Title117 = 117 : Title127 = 127
                              Title098 = 98 : Title108 = 108 : Title118 = 118
                                               Title119 = 119
                                               Title120 = 120
        '>>> #4055 2022.04.05
        Title10001 = 10001
        '<<< #4055
    End Enum
    ''' <summary>
    ''' Runs only in Output mode with prices hidden. It writes an empty string over each price
    ''' column's header cell, so the page-count pass is never affected.
    ''' </summary>
    Private Sub setHidePriceHeader(exSheet As EC.ExSheet)
        If Mode = Modes.Output AndAlso IsShowPrice = False Then
            exSheet.SetValue(Ckey.OutdoorUnitsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.IndoorUnitsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.DXKitItemsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.VentilatorsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.ERVControlInterfacesPrice, -1, 0, "")
            exSheet.SetValue(Ckey.YJointsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.MultiFlowSelectorsPrice, -1, 0, "")
            exSheet.SetValue(Ckey.AccessoriesPrice, -1, 0, "")
            ' The piping header is cleared two rows above its anchor; the other price headers are
            ' cleared one row above.
            exSheet.SetValue(Ckey.PipingLengthPrice, -2, 0, "")
            exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountPrice, -1, 0, "")
        End If
    End Sub

#Region "値を設定する"
    ''' <summary>
    ''' Everything one sheet shows, gathered by getValues. The item dictionaries are keyed by model
    ''' text so repeated models merge. PlList is keyed by pipe diameter, and RcaList keeps its rows
    ''' in the order they were added.
    ''' </summary>
    Structure OutputValues
        Public SystemName As String
        Public OutOfSpec As Boolean
        Public OuList As Dictionary(Of String, ItemValue)
        Public IuList As Dictionary(Of String, ItemValue)
        Public DxList As Dictionary(Of String, ItemValue)
        Public VentiList As Dictionary(Of String, ItemValue)
        Public ErvList As Dictionary(Of String, ItemValue)
        Public YjList As Dictionary(Of String, ItemValue)
        Public MfsList As Dictionary(Of String, ItemValue)
        Public LdIFList As Dictionary(Of String, ItemValue)
        Public AcList As Dictionary(Of String, ItemValue)
        ''' <summary>
        ''' Keyed by the diameter value itself, so gas, liquid and discharge runs of one diameter
        ''' share a row.
        ''' </summary>
        Public PlList As Dictionary(Of Decimal, PipingLengthItemValue)
        Public RcaList As List(Of RefrigerantChargeAmountItemValue)
        ''' <summary>
        ''' Total refrigerant amount in base units; it is converted to display units only when the
        ''' total row is written.
        ''' </summary>
        Public TotalAmount As Double
        Public CoolingDB As String
        Public HeatingWB As String
        Public OuMOCP As Decimal
        Public OuMCA As Decimal
        Public OuProtectionDeviceSize As String
        Public OuProtectionDeviceSizeDescription As String
        Public OuWireOrAWG As String
        Public OuWireOrAWGDescription As String
        Public IuMCA As Decimal
        Public IuProtectionDeviceSize As String
        Public IuProtectionDeviceSizeDescription As String
        Public IuWireOrAWG As String
        Public IuWireOrAWGDescription As String
        Public VentiMCA As Decimal
        Public ErvMCA As Decimal
        Public TotalSystemName As String
        ''' <summary>
        ''' Grand total, raised by each priced section while it writes cells. It stays 0 in PageCnt
        ''' mode because those writes are skipped there.
        ''' </summary>
        Public TotalPrice As Decimal
        Public Notes As String
        ''' <summary>
        ''' A structure's default initialization leaves reference fields as Nothing, so this
        ''' constructor is what creates every collection; getValues always goes through it.
        ''' TotalSystemName starts equal to the system name.
        ''' </summary>
        Public Sub New(systemName As String)
            Me.SystemName = systemName
            Me.OutOfSpec = False
            Me.OuList = New Dictionary(Of String, ItemValue)
            Me.IuList = New Dictionary(Of String, ItemValue)
            Me.DxList = New Dictionary(Of String, ItemValue)
            Me.VentiList = New Dictionary(Of String, ItemValue)
            Me.ErvList = New Dictionary(Of String, ItemValue)
            Me.YjList = New Dictionary(Of String, ItemValue)
            Me.MfsList = New Dictionary(Of String, ItemValue)
            Me.LdIFList = New Dictionary(Of String, ItemValue)
            Me.AcList = New Dictionary(Of String, ItemValue)
            Me.PlList = New Dictionary(Of Decimal, PipingLengthItemValue)
            Me.RcaList = New List(Of RefrigerantChargeAmountItemValue)
            Me.TotalAmount = 0
            Me.CoolingDB = ""
            Me.HeatingWB = ""
            Me.OuMOCP = 0
            Me.OuMCA = 0
            Me.OuProtectionDeviceSize = ""
            Me.OuProtectionDeviceSizeDescription = ""
            Me.OuWireOrAWG = ""
            Me.OuWireOrAWGDescription = ""
            Me.IuMCA = 0
            Me.IuProtectionDeviceSize = ""
            Me.IuProtectionDeviceSizeDescription = ""
            Me.IuWireOrAWG = ""
            Me.IuWireOrAWGDescription = ""
            Me.VentiMCA = 0
            Me.ErvMCA = 0
            Me.TotalSystemName = systemName
            Me.TotalPrice = 0
            Me.Notes = ""
        End Sub
    End Structure

    ''' <summary>
    ''' One merged line of a bill-of-materials section.
    ''' </summary>
    Structure ItemValue
        Public Model As String
        Public Quantity As Integer
        Public UnitPrice As Decimal
        ''' <summary>
        ''' Only outdoor unit rows read this flag. Set units added by the four-argument AddOuList
        ''' leave it False and get no price cell.
        ''' </summary>
        Public IsPriceOut As Boolean
        Public Description As String
        ''' <summary>
        ''' First sort key for indoor units (the type name). Other sections leave it Nothing and
        ''' sort only by sortValue and Model, or not at all.
        ''' </summary>
        Public StringSortValue As String
        ''' <summary>
        ''' Numeric sort key. It holds the capacity code for outdoor set units, indoor units and DX
        ''' valves, and the maximum air volume for ventilators; when unset it is 0.
        ''' </summary>
        Public sortValue As Decimal
    End Structure

    ''' <summary>
    ''' One pipe diameter's totals. TotalLength is the sum of the GasSide, DischargeSide and
    ''' LiquidSize contributions, and it is the quantity used for pricing.
    ''' </summary>
    Structure PipingLengthItemValue
        Public PipeDiameter As String
        Public TotalLength As Decimal
        Public UnitPrice As Decimal
        Public GasSide As Decimal
        Public DischargeSide As Decimal
        Public LiquidSize As Decimal
    End Structure

    ''' <summary>
    ''' A refrigerant charge row. Amount is already formatted text; Quantity and UnitPrice feed the
    ''' price only when hidePrice is False.
    ''' </summary>
    Structure RefrigerantChargeAmountItemValue
        Public Refrigerant As String
        Public Amount As String
        Public Quantity As Decimal
        Public UnitPrice As Decimal
        Public Description As String
        Public remarks As String
        ''' <summary>
        ''' Set on every large PAC row after the first outdoor unit, so only the first unit's rows
        ''' carry a price.
        ''' </summary>
        Public hidePrice As Boolean
    End Structure

    ''' <summary>
    ''' Rebuilt by getValues on every updateExcelSheet call. The sections read it and add their
    ''' totals to TotalPrice.
    ''' </summary>
    Private _values As OutputValues

#End Region

#Region "数式を設定する"
    ''' <summary>
    ''' Data anchors. The sheet maps each member to a cell through GetCol and GetRow, and the
    ''' offsets returned by the offset helpers are added to that cell's row. For example, the
    ''' outdoor unit columns run from 1101 to 1104.
    ''' </summary>
    Private Enum Ckey
        Title = 1000
        System = 1001      '>> #3175 2021.03.04
        '室外ユニット
        OutdoorUnitsModel = 1101
        OutdoorUnitsQuantity = 1102
        OutdoorUnitsPrice = 1103
        OutdoorUnitsDescription = 1104
        '室内ユニット
        IndoorUnitsModel = 1201
        IndoorUnitsQuantity = 1202
        IndoorUnitsPrice = 1203
        IndoorUnitsDescription = 1204
        'DＸキット
        DXKitItemsModel = 2201
        DXKitItemsQuantity = 2202
        DXKitItemsPrice = 2203
        DXKitItemsDescription = 2204
        '全熱交ベンチレータ
        VentilatorsModel = 1211
        VentilatorsQuantity = 1212
        VentilatorsPrice = 1213
        VentilatorsDescription = 1214
        '全熱交給気ユニット
        ERVControlInterfacesModel = 1221
        ERVControlInterfacesQuantity = 1222
        ERVControlInterfacesPrice = 1223
        ERVControlInterfacesDescription = 1224
        'Y分岐
        YJointsModel = 1301
        YJointsQuantity = 1302
        YJointsPrice = 1303
        YJointsDescription = 1304
        '冷媒分岐
        MultiFlowSelectorsModel = 1401
        MultiFlowSelectorsQuantity = 1402
        MultiFlowSelectorsPrice = 1403
        MultiFlowSelectorsDescription = 1404
        '漏洩検知担当
        LeakDetectorIFsModel = 1451
        LeakDetectorIFsQuantity = 1452
        LeakDetectorIFsPrice = 1453
        LeakDetectorIFsDescription = 1454
        'アクセサリー類
        AccessoriesModel = 1501
        AccessoriesQuantity = 1502
        AccessoriesPrice = 1503
        AccessoriesDescription = 1504
        '配管部材列
        PipingLengthPipeDiameter = 1601
        PipingLengthTotalLength = 1602
        PipingLengthPrice = 1603
        PipingLengthGasSide = 1604
        PipingLengthDischargeSide = 1605
        PipingLengthLiquidSize = 1606
        '冷媒チャージ量合計
        TotalRefrigerantChargeAmountRefrigerant = 1701
        TotalRefrigerantChargeAmountAmount = 1702
        TotalRefrigerantChargeAmountPrice = 1703
        TotalRefrigerantChargeAmountDescription = 1704
        TotalRefrigerantChargeAmountRemarks = 1705
        ''' <summary>
        ''' A single row under the refrigerant lines, written only when at least one refrigerant row
        ''' exists.
        ''' </summary>
        TotalRefrigerantChargeAmountTotal = 1712
        'システム価格総額
        TotalSystemName = 1721
        TotalPrice = 1723
        '室外設計条件
        OutdoorDesignTemperatureCooling = 1801
        OutdoorDesignTemperatureHeating = 1802
        '電気情報(ALL)
        '室外ユニット
        OutdoorUnitsMOCP = 1901
        OutdoorUnitsMCA = 1902
        OutdoorUnitsProtectionDeviceSize = 1903
        OutdoorUnitsWireOrAWG = 1904
        OutdoorUnitsProtectionDeviceSizeDescription = 1905
        OutdoorUnitsWireOrAWGDescription = 1906
        '室内ユニット
        IndoorUnitsTotalMCA = 2001
        IndoorUnitsProtectionDeviceSize = 2002
        IndoorUnitsWireOrAWG = 2003
        IndoorUnitsProtectionDeviceSizeDescription = 2004
        IndoorUnitsWireOrAWGDescription = 2005
        '全熱交換器ベンチレーター
        VentilatorsTotalMCA = 2011
        '全熱交給気ユニット
        ERVControlInterfacesTotalMCA = 2021
        'メモ
        Notes = 2101
        '終端文追加により、非表示のメモを設定
        NotesEnd = 2102
    End Enum

    ''' <summary>
    ''' Requests one offset per outdoor entry in both modes. In Output mode it then writes the
    ''' entries sorted by sortValue and then by model.
    ''' </summary>
    Private Sub updateOutdoorUnits(exSheet As EC.ExSheet)
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.OuList.Count, 1, 2, Ckey.OutdoorUnitsModel, 1)
        If Mode = Modes.Output Then
            Dim value As ItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal

            For Each valueKv As ItemValue In From o As ItemValue In _values.OuList.Values Order By o.sortValue, o.Model
                value = valueKv
                exSheet.SetValue(Ckey.OutdoorUnitsModel, offsetList(index), 0, value.Model)
                ' Set units added by the four-argument AddOuList keep Quantity 0, so their
                ' quantity cell stays empty instead of showing 0.
                If value.Quantity <> 0 Then
                    exSheet.SetValue(Ckey.OutdoorUnitsQuantity, offsetList(index), 0, CDec(value.Quantity))
                End If
                ' Both the show-price switch and the entry's own flag are required. Set units have
                ' IsPriceOut False and add nothing to TotalPrice.
                If Me.IsShowPrice AndAlso value.IsPriceOut Then
                    ' Line total is quantity × unit price × markup, rounded as GetMarkupTotal
                    ' does.
                    totalPrice = Me.GetMarkupTotal(New Decimal(value.Quantity), value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.OutdoorUnitsPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.OutdoorUnitsDescription, offsetList(index), 0, value.Description)
                '解像度対策
                Dim col As Integer = exSheet.GetCol(Ckey.OutdoorUnitsModel)
                ' The row is the anchor row plus this entry's offset, which is the same cell
                ' SetValue just used for the model.
                Dim row As Integer = exSheet.GetRow(Ckey.OutdoorUnitsModel) + offsetList(index)
                ' Fit is turned on for the model cell of this row. In this class, only these cells
                ' and the refrigerant remark cells get Fit.
                exSheet.XlBook.Pos(col, row).Attr.Fit = True
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as outdoor units, but every row shows its quantity and, when prices are on, its
    ''' price. Rows sort by type name, then capacity code, then model. For example, two entries of
    ''' one type with capacities 2.5 and 1.5 print the 1.5 row first.
    ''' </summary>
    Private Sub updateIndoorUnits(exSheet As EC.ExSheet)
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.IuList.Count, 1, 2, Ckey.IndoorUnitsModel, 1)
        If Mode = Modes.Output Then
            Dim value As ItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            For Each valueKv As ItemValue In From o As ItemValue In _values.IuList.Values Order By o.StringSortValue, o.sortValue, o.Model
                value = valueKv

                exSheet.SetValue(Ckey.IndoorUnitsModel, offsetList(index), 0, value.Model)
                exSheet.SetValue(Ckey.IndoorUnitsQuantity, offsetList(index), 0, CDec(value.Quantity))

                ' The price is written whenever prices are shown, even when GetMarkupTotal returns
                ' 0 because no unit price matched.
                If Me.IsShowPrice Then
                    totalPrice = Me.GetMarkupTotal(New Decimal(value.Quantity), value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.IndoorUnitsPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.IndoorUnitsDescription, offsetList(index), 0, value.Description)
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' DX kit parts. Controllers are added with sortValue 0 and valves with the indoor unit's
    ''' capacity code, so after sorting the controllers come before valves of positive capacity.
    ''' </summary>
    Private Sub updateDXKitItems(exSheet As EC.ExSheet)
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.DxList.Count, 1, 2, Ckey.DXKitItemsModel, 1)
        If Mode = Modes.Output Then
            Dim value As ItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            For Each valueKv As ItemValue In From o As ItemValue In _values.DxList.Values Order By o.sortValue, o.Model
                value = valueKv

                exSheet.SetValue(Ckey.DXKitItemsModel, offsetList(index), 0, value.Model)
                exSheet.SetValue(Ckey.DXKitItemsQuantity, offsetList(index), 0, CDec(value.Quantity))

                If Me.IsShowPrice Then
                    totalPrice = Me.GetMarkupTotal(New Decimal(value.Quantity), value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.DXKitItemsPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.DXKitItemsDescription, offsetList(index), 0, value.Description)
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Ventilators sort by maximum air volume, then by model.
    ''' </summary>
    Private Sub updateVentilators(exSheet As EC.ExSheet)
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.VentiList.Count, 1, 2, Ckey.VentilatorsModel, 1)
        If Mode = Modes.Output Then
            Dim value As ItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            For Each valueKv As ItemValue In From o As ItemValue In _values.VentiList.Values Order By o.sortValue, o.Model
                value = valueKv

                exSheet.SetValue(Ckey.VentilatorsModel, offsetList(index), 0, value.Model)
                exSheet.SetValue(Ckey.VentilatorsQuantity, offsetList(index), 0, CDec(value.Quantity))

                If Me.IsShowPrice Then
                    totalPrice = Me.GetMarkupTotal(New Decimal(value.Quantity), value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.VentilatorsPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.VentilatorsDescription, offsetList(index), 0, value.Description)
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' ERV kits, Y joints, multi-flow selectors, leak detector interfaces and accessories are
    ''' written without sorting, in the order the dictionary enumerates its entries.
    ''' </summary>
    Private Sub updateERVControlInterfaces(exSheet As EC.ExSheet)
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.ErvList.Count, 1, 2, Ckey.ERVControlInterfacesModel, 1)
        If Mode = Modes.Output Then
            Dim value As ItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            For Each valueKv As ItemValue In _values.ErvList.Values
                value = valueKv

                exSheet.SetValue(Ckey.ERVControlInterfacesModel, offsetList(index), 0, value.Model)
                exSheet.SetValue(Ckey.ERVControlInterfacesQuantity, offsetList(index), 0, CDec(value.Quantity))

                If Me.IsShowPrice Then
                    totalPrice = Me.GetMarkupTotal(New Decimal(value.Quantity), value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.ERVControlInterfacesPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.ERVControlInterfacesDescription, offsetList(index), 0, value.Description)
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Y joint rows also hold branches. One call can add more than one unit, because DX kit branch
    ''' counts are passed in as quantities.
    ''' </summary>
    Private Sub updateYJoints(exSheet As EC.ExSheet)
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.YjList.Count, 1, 2, Ckey.YJointsModel, 1)
        If Mode = Modes.Output Then
            Dim value As ItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            For Each valueKv As ItemValue In _values.YjList.Values
                value = valueKv

                exSheet.SetValue(Ckey.YJointsModel, offsetList(index), 0, value.Model)
                exSheet.SetValue(Ckey.YJointsQuantity, offsetList(index), 0, CDec(value.Quantity))

                If Me.IsShowPrice Then
                    totalPrice = Me.GetMarkupTotal(New Decimal(value.Quantity), value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.YJointsPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.YJointsDescription, offsetList(index), 0, value.Description)
                index += 1
            Next
        End If
    End Sub

    Private Sub updateMultiFlowSelectors(exSheet As EC.ExSheet)
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.MfsList.Count, 1, 2, Ckey.MultiFlowSelectorsModel, 1)
        If Mode = Modes.Output Then
            Dim value As ItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            For Each valueKv As ItemValue In _values.MfsList.Values
                value = valueKv

                exSheet.SetValue(Ckey.MultiFlowSelectorsModel, offsetList(index), 0, value.Model)
                exSheet.SetValue(Ckey.MultiFlowSelectorsQuantity, offsetList(index), 0, CDec(value.Quantity))

                If Me.IsShowPrice Then
                    totalPrice = Me.GetMarkupTotal(New Decimal(value.Quantity), value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.MultiFlowSelectorsPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.MultiFlowSelectorsDescription, offsetList(index), 0, value.Description)
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Leak detector interface rows; their detectors and options appear in the accessory section
    ''' instead.
    ''' </summary>
    Private Sub updateLeakDetectorIFs(exSheet As EC.ExSheet)
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.LdIFList.Count, 1, 2, Ckey.LeakDetectorIFsModel, 1)
        If Mode = Modes.Output Then
            Dim value As ItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            For Each valueKv As ItemValue In _values.LdIFList.Values
                value = valueKv

                exSheet.SetValue(Ckey.LeakDetectorIFsModel, offsetList(index), 0, value.Model)
                exSheet.SetValue(Ckey.LeakDetectorIFsQuantity, offsetList(index), 0, CDec(value.Quantity))

                If Me.IsShowPrice Then
                    totalPrice = Me.GetMarkupTotal(New Decimal(value.Quantity), value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.LeakDetectorIFsPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.LeakDetectorIFsDescription, offsetList(index), 0, value.Description)
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Accessories collect options, controllers, panels, timers, valves and more from getValues. A
    ''' merged entry keeps the unit price from its first addition.
    ''' </summary>
    Private Sub updateAccessories(exSheet As EC.ExSheet)
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.AcList.Count, 1, 2, Ckey.AccessoriesModel, 1)
        If Mode = Modes.Output Then
            Dim value As ItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            For Each valueKv As ItemValue In _values.AcList.Values
                value = valueKv

                exSheet.SetValue(Ckey.AccessoriesModel, offsetList(index), 0, value.Model)
                exSheet.SetValue(Ckey.AccessoriesQuantity, offsetList(index), 0, CDec(value.Quantity))

                If Me.IsShowPrice Then
                    totalPrice = Me.GetMarkupTotal(New Decimal(value.Quantity), value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.AccessoriesPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.AccessoriesDescription, offsetList(index), 0, value.Description)
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Piping rows sorted by diameter in ascending order. Each row shows the diameter text, the
    ''' total length and the gas, discharge and liquid shares, converted to the document's length
    ''' unit.
    ''' </summary>
    Private Sub updatePipingLength(exSheet As EC.ExSheet)
        ' The count is the number of distinct diameters, not the number of tubes.
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.PlList.Count, 1, 3, Ckey.PipingLengthPipeDiameter, 1)
        If Mode = Modes.Output Then
            Dim value As PipingLengthItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            ' Sorting by the Decimal key gives numeric order, so 6.35 comes before 12.7, which a
            ' text sort of the diameter label would reverse.
            For Each valueKv As KeyValuePair(Of Decimal, PipingLengthItemValue) In From o In _values.PlList Order By o.Key '>> #3434 2021.09.16
                value = valueKv.Value

                exSheet.SetValue(Ckey.PipingLengthPipeDiameter, offsetList(index), 0, value.PipeDiameter)
                exSheet.SetValue(Ckey.PipingLengthTotalLength, offsetList(index), 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, value.TotalLength, False, False))

                If Me.IsShowPrice Then
                    ' Total length serves as the quantity, so the price is base-unit length × unit
                    ' price × markup.
                    totalPrice = Me.GetMarkupTotal(value.TotalLength, value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.PipingLengthPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.PipingLengthGasSide, offsetList(index), 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, value.GasSide, False, False))
                exSheet.SetValue(Ckey.PipingLengthDischargeSide, offsetList(index), 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, value.DischargeSide, False, False))
                exSheet.SetValue(Ckey.PipingLengthLiquidSize, offsetList(index), 0, _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, value.LiquidSize, False, False))
                index += 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes each refrigerant row in list order and prices only rows whose hidePrice is False. A
    ''' total row is written only when any rows exist.
    ''' </summary>
    Private Sub updateTotalRefrigerantChargeAmount(exSheet As EC.ExSheet)
        ' The count is the number of refrigerant rows: two for a normal system, or two per outdoor
        ' unit in the large PAC case.
        Dim offsetList As List(Of Integer) = GetDetailOffsets(exSheet, _values.RcaList.Count, 1, 2, Ckey.TotalRefrigerantChargeAmountRefrigerant, 1)
        If Mode = Modes.Output Then
            Dim value As RefrigerantChargeAmountItemValue
            Dim index As Integer = 0
            Dim totalPrice As Decimal
            For Each value In _values.RcaList
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRefrigerant, offsetList(index), 0, value.Refrigerant)
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountAmount, offsetList(index), 0, value.Amount)

                ' On the normal path the first row has Quantity 0, so its price cell shows the 0
                ' that GetMarkupTotal returns.
                If Me.IsShowPrice AndAlso value.hidePrice = False Then
                    totalPrice = Me.GetMarkupTotal(value.Quantity, value.UnitPrice)
                    Dim text As String = _document.UnitSetting.CurrenyToUnitWithUnitText(totalPrice)
                    exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountPrice, offsetList(index), 0, text)
                    _values.TotalPrice += totalPrice
                End If
                exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountDescription, offsetList(index), 0, value.Description)
                ' Remarks appear only when outputRefRemarks is True and the row has text; that
                ' cell is then bolded and set to Fit.
                If outputRefRemarks AndAlso Not String.IsNullOrEmpty(value.remarks) Then
                    exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountRemarks, offsetList(index), 0, value.remarks)
                    Dim col As Integer = exSheet.GetCol(Ckey.TotalRefrigerantChargeAmountRemarks)
                    Dim row As Integer = exSheet.GetRow(Ckey.TotalRefrigerantChargeAmountRemarks) + offsetList(index)
                    exSheet.XlBook.Pos(col, row, col, row).Attr.FontStyle = ExcelCreator6.xlFontStyle.fsBold
                    '解像度対策
                    exSheet.XlBook.Pos(col, row).Attr.Fit = True
                End If
                index += 1
            Next
        End If
        ' The count is 1 when there is at least one row and 0 otherwise. With 0, the total-row
        ' write below is skipped.
        Dim hasTotal As Integer = CInt(IIf(_values.RcaList.Count > 0, 1, 0))
        offsetList = GetFixedOffsets(exSheet, hasTotal, 0, 0, Ckey.TotalRefrigerantChargeAmountTotal, 1)
        If Mode = Modes.Output AndAlso hasTotal > 0 Then
            ' TotalAmount is a Double summed in base units; it is converted to Decimal and to
            ' display units only here.
            Dim totalText As String = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.RefrigerantAmount, CDec(_values.TotalAmount), False, False)
            exSheet.SetValue(Ckey.TotalRefrigerantChargeAmountTotal, offsetList(0), 0, totalText)
        End If
    End Sub

    ''' <summary>
    ''' A single grand total row, requested only when prices are shown. It must run after all priced
    ''' sections because it reads TotalPrice.
    ''' </summary>
    Private Sub updateTotalPrice(exSheet As EC.ExSheet)
        Dim displayCnt As Integer = CInt(IIf(IsShowPrice, 1, 0))
        Dim offsetList As List(Of Integer) = GetSplittableFixedOffsets(exSheet, displayCnt, 1, 0, Ckey.TotalPrice, 1)
        If Mode = Modes.Output AndAlso displayCnt > 0 Then
            exSheet.SetValue(Ckey.TotalSystemName, offsetList(0), 0, _values.TotalSystemName)
            exSheet.SetValue(Ckey.TotalPrice, offsetList(0), 0, _document.UnitSetting.CurrenyToUnitWithUnitText(_values.TotalPrice))
        End If
    End Sub

    ''' <summary>
    ''' Two cells, cooling dry bulb and then heating wet bulb. Systems whose text is "Ventilators"
    ''' or "ERV" request no rows and write nothing.
    ''' </summary>
    Private Sub updateOutdoorDesignTemperature(exSheet As EC.ExSheet)
        Dim count As Integer = 2
        Select Case TubingSystem.Text
            Case "Ventilators", "ERV"
                count = 0
        End Select
        Dim offsetList2 As List(Of Integer) = GetSplittableFixedOffsets(exSheet, count, 1, 2, Ckey.OutdoorDesignTemperatureCooling, 2)
        If Mode = Modes.Output AndAlso count > 0 Then
            exSheet.SetValue(Ckey.OutdoorDesignTemperatureCooling, offsetList2(0), 0, _values.CoolingDB)
            exSheet.SetValue(Ckey.OutdoorDesignTemperatureHeating, offsetList2(1), 0, _values.HeatingWB)
        End If

    End Sub


    ''' <summary>
    ''' Four slots for outdoor electrical data, and none for Ventilators or ERV systems. The
    ''' description texts share the offsets of the protection device size and the wire size, so each
    ''' note lands on the same row as its value.
    ''' </summary>
    Private Sub updateElectronicInformationOutdoorUnits(exSheet As EC.ExSheet)
        Dim count As Integer = 4
        Select Case TubingSystem.Text
            Case "Ventilators", "ERV"
                count = 0
        End Select
        Dim offsetList3 As List(Of Integer) =
               GetSplittableFixedOffsets(exSheet, count, 1, 2, Ckey.OutdoorUnitsMOCP, 4)
        If Mode = Modes.Output AndAlso count > 0 Then
            exSheet.SetValue(Ckey.OutdoorUnitsMOCP, offsetList3(0), 0, _values.OuMOCP)
            exSheet.SetValue(Ckey.OutdoorUnitsMCA, offsetList3(1), 0, _values.OuMCA)
            exSheet.SetValue(Ckey.OutdoorUnitsProtectionDeviceSize, offsetList3(2), 0, _values.OuProtectionDeviceSize)
            exSheet.SetValue(Ckey.OutdoorUnitsWireOrAWG, offsetList3(3), 0, _values.OuWireOrAWG)
            ' When the size text was blank, getValues put a resource note into the description.
            ' Otherwise the description is empty and an empty string is written.
            exSheet.SetValue(Ckey.OutdoorUnitsProtectionDeviceSizeDescription, offsetList3(2), 0, _values.OuProtectionDeviceSizeDescription)
            exSheet.SetValue(Ckey.OutdoorUnitsWireOrAWGDescription, offsetList3(3), 0, _values.OuWireOrAWGDescription)
        End If

    End Sub

    ''' <summary>
    ''' Indoor counterpart with three slots: total MCA, protection device size and wire size. The
    ''' descriptions reuse the second and third slots.
    ''' </summary>
    Private Sub updateElectronicInformationIndoorUnits(exSheet As EC.ExSheet)
        Dim count As Integer = 3
        Select Case TubingSystem.Text
            Case "Ventilators", "ERV"
                count = 0
        End Select
        Dim offsetList4 As List(Of Integer) =
                GetSplittableFixedOffsets(exSheet, count, 1, 2, Ckey.IndoorUnitsTotalMCA, 3)
        If Mode = Modes.Output AndAlso count > 0 Then
            exSheet.SetValue(Ckey.IndoorUnitsTotalMCA, offsetList4(0), 0, _values.IuMCA)
            exSheet.SetValue(Ckey.IndoorUnitsProtectionDeviceSize, offsetList4(1), 0, _values.IuProtectionDeviceSize)
            exSheet.SetValue(Ckey.IndoorUnitsWireOrAWG, offsetList4(2), 0, _values.IuWireOrAWG)
            exSheet.SetValue(Ckey.IndoorUnitsProtectionDeviceSizeDescription, offsetList4(1), 0, _values.IuProtectionDeviceSizeDescription)
            exSheet.SetValue(Ckey.IndoorUnitsWireOrAWGDescription, offsetList4(2), 0, _values.IuWireOrAWGDescription)
        End If

    End Sub
    ''' <summary>
    ''' Requests one slot only for systems whose text is exactly "Ventilators", and zero otherwise.
    ''' </summary>
    Private Sub updateElectronicInformationVentilators(exSheet As EC.ExSheet)
        Dim count As Integer = 0
        If TubingSystem.Text = "Ventilators" Then
            count = 1
        End If
        Dim offsetList5 As List(Of Integer) =
               GetSplittableFixedOffsets(exSheet, count, 1, 2, Ckey.VentilatorsTotalMCA, 1)
        If Mode = Modes.Output Then
        End If

    End Sub
    ''' <summary>
    ''' Requests one slot only when the system text is exactly "ERV".
    ''' </summary>
    Private Sub updateElectronicInformationERVControlInterfaces(exSheet As EC.ExSheet)
        Dim count As Integer = 0
        If TubingSystem.Text = "ERV" Then
            count = 1
        End If
        Dim offsetList6 As List(Of Integer) =
               GetSplittableFixedOffsets(exSheet, count, 1, 2, Ckey.ERVControlInterfacesTotalMCA, 1)
        If Mode = Modes.Output Then
        End If

    End Sub

    ''' <summary>
    ''' Sizes the notes block by its line count and merges it into one text area. For example, "a" +
    ''' CRLF + "b" + CR + "c" becomes a, LF, b, CR, c after the CRLF replace, then splits into 3
    ''' lines. Notes that are blank or only whitespace count as 0 rows.
    ''' </summary>
    Private Sub updateNotes(exSheet As EC.ExSheet)
        ' Rows the template reserves for notes; a shorter note causes the unused rows to be
        ' deleted.
        Dim def_line As Integer = 3

        ' An empty string still splits into one element, so this count is at least 1; Max enforces
        ' the same minimum.
        Dim noteBodyRowCnt As Integer = Math.Max(_values.Notes.Replace(vbCrLf, vbLf).Split(CChar(vbLf), CChar(vbCr)).Length, 1) '>> #3387 2021.08.18
        ' row_cnt decides whether the block is requested at all (0 for blank notes), while
        ' noteBodyRowCnt is passed as the block height.
        Dim row_cnt As Integer = CInt(IIf(String.IsNullOrWhiteSpace(_values.Notes), 0, noteBodyRowCnt))
        Dim offsetList As List(Of Integer) = GetFixedOffsets(exSheet, row_cnt, 1, 1, Ckey.Notes, noteBodyRowCnt)
        If Mode = Modes.Output Then
            If row_cnt > 0 Then
                Dim row As Integer = exSheet.GetRow(Ckey.Notes) + offsetList(0)
                Dim col As Integer = exSheet.GetCol(Ckey.Notes)
                Dim col_end As Integer = exSheet.GetCol(Ckey.NotesEnd)
                ' Merges from the Notes column to the NotesEnd column across every note line; for
                ' example, 2 lines starting at row 40 merge rows 40 to 41.
                exSheet.JointCell(col, row, col_end, row + noteBodyRowCnt - 1)
                ' A 1-line note deletes 3 - 1 = 2 rows starting at the first row + lines + 1.
                ' Notes of 3 or more lines delete nothing. OffsetRow shrinks by the count that
                ' DeleteRow reports, so later positions stay aligned.
                If row_cnt < def_line Then
                    OffsetRow -= DeleteRow(exSheet, row + noteBodyRowCnt + 1, def_line - row_cnt)
                End If

                '>>> #3387 2021.08.18
                'Textbox設定
                exSheet.SetValue(Ckey.Notes, offsetList(0), 0, _values.Notes)
                '<<< #3387
            Else
                ' Blank notes delete two rows, starting one row below the Notes anchor shifted by
                ' the current OffsetRow.
                OffsetRow -= DeleteRow(exSheet, exSheet.GetRow(Ckey.Notes) + OffsetRow + 1, 2)
            End If

        End If
    End Sub


#End Region

    ''' <summary>
    ''' Places the out-of-spec image once per page, only in Output mode and only when the system
    ''' reported errors. The row offset grows by PageRowCnt per page, so each image sits 8 rows
    ''' below its page's first row.
    ''' </summary>
    Private Sub setOutOfSpec(exSheet As EC.ExSheet)
        If Mode = Modes.Output AndAlso _values.OutOfSpec Then
            Dim offset As Integer = 0
            For i As Integer = 1 To PageCnt
                SetOutOfSpecImage(exSheet, offset + 8, 1, 750, i)
                offset += PageRowCnt
            Next
        End If
    End Sub
    Private Function IsCustomStd(ts As Model.TubingSystem) As Boolean
        Return False
    End Function

    Private Function IsCustom() As Boolean

        Return False
    End Function
    ''' <summary>
    ''' Called only from UpdateSheet, after setLayout; the page-count pass never writes labels.
    ''' </summary>
    Private Sub setSheetTitle(ByVal exSheet As EC.ExSheet)
        With exSheet

            ' Large PAC systems get a different label for the first section than other systems.
            If Me.IsCustomStd(Me.TubingSystem) OrElse Me.TubingSystem.isLargePAC Then
                .SetValue(TitleCkey.Title011, Me.GetString("D0050F0034"))
            Else
                .SetValue(TitleCkey.Title011, Me.GetString("D0039F0013"))
            End If
            .SetValue(TitleCkey.Title012, Me.GetString("D0001F0219"))
            .SetValue(TitleCkey.Title013, Me.GetString("D0001F0220"))
            .SetValue(TitleCkey.Title014, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title015, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title021, Me.GetString("D0039F0020"))
            .SetValue(TitleCkey.Title022, Me.GetString("D0001F0219"))
            .SetValue(TitleCkey.Title023, Me.GetString("D0001F0220"))
            .SetValue(TitleCkey.Title024, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title025, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title161, Me.GetString("D0001F0502"))
            .SetValue(TitleCkey.Title162, Me.GetString("D0001F0219"))
            .SetValue(TitleCkey.Title163, Me.GetString("D0001F0220"))
            .SetValue(TitleCkey.Title164, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title165, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title031, Me.GetString("D0059F0014"))
            .SetValue(TitleCkey.Title032, Me.GetString("D0001F0219"))
            .SetValue(TitleCkey.Title033, Me.GetString("D0001F0220"))
            .SetValue(TitleCkey.Title034, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title035, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title041, Me.GetString("D0059F0015"))
            .SetValue(TitleCkey.Title042, Me.GetString("D0001F0219"))
            .SetValue(TitleCkey.Title043, Me.GetString("D0001F0220"))
            .SetValue(TitleCkey.Title044, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title045, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title051, Me.GetString("D0094F0001"))
            .SetValue(TitleCkey.Title052, Me.GetString("D0001F0219"))
            .SetValue(TitleCkey.Title053, Me.GetString("D0001F0220"))
            .SetValue(TitleCkey.Title054, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title055, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title061, Me.GetString("D0094F0002"))
            .SetValue(TitleCkey.Title062, Me.GetString("D0001F0219"))
            .SetValue(TitleCkey.Title063, Me.GetString("D0001F0220"))
            .SetValue(TitleCkey.Title064, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title065, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title171, Me.GetString("D0001F1489"))
            .SetValue(TitleCkey.Title172, Me.GetString("D0001F0219"))
            .SetValue(TitleCkey.Title173, Me.GetString("D0001F0220"))
            .SetValue(TitleCkey.Title174, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title175, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title071, Me.GetString("D0020F0044"))
            .SetValue(TitleCkey.Title072, Me.GetString("D0001F0219"))
            .SetValue(TitleCkey.Title073, Me.GetString("D0001F0220"))
            .SetValue(TitleCkey.Title074, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title075, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title081, Me.GetString("D0094F0003"))
            .SetValue(TitleCkey.Title082, Me.GetString("D0005F0131"))
            .SetValue(TitleCkey.Title083, Me.GetString("D0094F0004"))
            .SetValue(TitleCkey.Title084, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title085, Me.GetString("D0094F0005"))
            .SetValue(TitleCkey.Title086, Me.GetString("D0094F0006"))
            .SetValue(TitleCkey.Title087, Me.GetString("D0094F0007"))

            .SetValue(TitleCkey.Title091, Me.GetString("D0094F0008"))
            Dim reftype As String = ""
            ' The refrigerant name is substituted into a formatted label. A refrigerant type
            ' outside these three leaves the placeholder empty.
            Select Case TubingSystem.RefrigerantTypeROM
                Case Model.RefrigerantTypeKeys.R410A
                    reftype = "R410A"
                Case Model.RefrigerantTypeKeys.R32
                    reftype = "R32"
                Case Model.RefrigerantTypeKeys.R454B
                    reftype = "R454B"
            End Select
            .SetValue(TitleCkey.Title092, String.Format(Me.GetString("D0094F0009"), reftype))
            .SetValue(TitleCkey.Title093, Me.GetString("D0096F0013"))
            .SetValue(TitleCkey.Title094, Me.GetString("D0050F0012"))
            .SetValue(TitleCkey.Title095, Me.GetString("D0050F0009"))
            ' The remarks header is written only when remarks have their own column; see
            ' setLayout.
            If outputRefRemarks Then        '>> #3681 2021.02.03
                .SetValue(TitleCkey.Title098, Me.GetString("D0005F0029"))
            End If

            .SetValue(TitleCkey.Title096, Me.GetString("D0094F0010"))
            .SetValue(TitleCkey.Title097, Me.GetString("D0094F0011"))

            .SetValue(TitleCkey.Title101, Me.GetString("D0094F0012"))
            .SetValue(TitleCkey.Title102, Me.GetString("D0094F0013"))
            .SetValue(TitleCkey.Title103, Me.GetString("D0050F0009"))

            .SetValue(TitleCkey.Title104, Me.GetString("DO001O0024"))
            .SetValue(TitleCkey.Title105, Me.GetString("D0024F0007"))
            .SetValue(TitleCkey.Title106, Me.GetString("D0034F0014"))
            .SetValue(TitleCkey.Title107, Me.GetString("D0024F0008"))
            .SetValue(TitleCkey.Title108, Me.GetString("D0034F0015"))

            .SetValue(TitleCkey.Title111, Me.GetString("D0096F0000"))
            .SetValue(TitleCkey.Title112, Me.GetString("D0096F0001"))
            .SetValue(TitleCkey.Title113, Me.GetString("D0096F0002"))
            .SetValue(TitleCkey.Title114, Me.GetString("D0050F0009"))
            .SetValue(TitleCkey.Title115, Me.GetString("D0096F0003"))
            .SetValue(TitleCkey.Title116, Me.GetString("D0096F0004"))
            .SetValue(TitleCkey.Title117, Me.GetString("D0096F0005"))
            .SetValue(TitleCkey.Title118, Me.GetString("D0096F0006"))
            .SetValue(TitleCkey.Title119, Me.GetString("D0096F0007"))
            .SetValue(TitleCkey.Title120, Me.GetString("D0096F0008"))

            .SetValue(TitleCkey.Title121, Me.GetString("D0096F0014"))
            .SetValue(TitleCkey.Title122, Me.GetString("D0096F0001"))
            .SetValue(TitleCkey.Title123, Me.GetString("D0096F0002"))
            .SetValue(TitleCkey.Title124, Me.GetString("D0050F0009"))
            .SetValue(TitleCkey.Title125, Me.GetString("D0096F0010"))
            .SetValue(TitleCkey.Title126, Me.GetString("D0096F0007"))
            .SetValue(TitleCkey.Title127, Me.GetString("D0096F0008"))

            .SetValue(TitleCkey.Title131, Me.GetString("D0096F0009"))
            .SetValue(TitleCkey.Title132, Me.GetString("D0096F0001"))
            .SetValue(TitleCkey.Title133, Me.GetString("D0096F0002"))
            .SetValue(TitleCkey.Title134, Me.GetString("D0050F0009"))
            .SetValue(TitleCkey.Title135, Me.GetString("D0096F0010"))

            .SetValue(TitleCkey.Title141, Me.GetString("D0096F0011"))
            .SetValue(TitleCkey.Title142, Me.GetString("D0096F0001"))
            .SetValue(TitleCkey.Title143, Me.GetString("D0096F0002"))
            .SetValue(TitleCkey.Title144, Me.GetString("D0050F0009"))
            .SetValue(TitleCkey.Title145, Me.GetString("D0096F0010"))

            .SetValue(TitleCkey.Title151, Me.GetString("D0096F0012"))

            '>>> #4055 2022.04.05
            If Model.RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = ReportSheet.OutputMode.Excel Then
                ' Written only in simple mode when output goes to Excel.
                .SetValue(TitleCkey.Title10001, Me.GetString("D0059F0022"))    '簡易版
            End If
            '<<< #4055
        End With

    End Sub

    ''' <summary>
    ''' Collects all sheet data into a fresh _values. Accessories from outdoor options, indoor
    ''' units, ventilators, ERV kits, leak detectors, valves and flow selectors share one AcList and
    ''' merge by model. Piping from several tube sources merges by diameter in PlList. Each entry
    ''' gets its unit price immediately through GetPrice, which returns 0 when prices are hidden.
    ''' </summary>
    Private Sub getValues()

        ' Replacing the structure resets every list and TotalPrice, so a rebuild never adds onto
        ' old values.
        _values = New OutputValues(Me.TubingSystem.DisplayText)
        Dim ts As Model.TubingSystem = Me.TubingSystem
        ' setOutOfSpec reads this to decide whether to draw out-of-spec images.
        _values.OutOfSpec = Me.TubingSystem.ErrorCheckClass.IsReportError

        '>>> #3768 2021.03.05
        If Me.TubingSystem.isLargePAC = True Then
            ' Large PAC systems list one outdoor line named after the PAC model, priced under the
            ' LargePAC key using the PAC detail key.
            Dim largeOU As Model.FixedOutdoorUnit = Me.TubingSystem.LargePACDetail.OutdoorUnit
            Dim largePACName As String = ts.LargePACDetail.PACModelName
            Me.AddOuList(Model.GlobalModule.UnitPriceObjectKeys.LargePAC, ts.LargePACDetail.Key, largePACName, largeOU.Division.DivisionName, ts)

        Else
            '   システムに設定されている室外ユニット
            Dim systemOuMaster As Model.FixedOutdoorUnit = TubingSystem.GetSystemOuMaster
            ' Without a system outdoor master, no outdoor line, MOCP or MCA is set, and those
            ' fields keep their zero defaults.
            If systemOuMaster IsNot Nothing Then
                Dim systemMasterName As String = String.Empty
                Dim systemMasterSet1Name As String = String.Empty
                Dim systemMasterSet2Name As String = String.Empty
                Dim systemMasterSet3Name As String = String.Empty
                Dim systemMasterSet4Name As String = String.Empty
                Dim systemMasterSet5Name As String = String.Empty
                Dim antiCorrosion As Boolean = TubingSystem.AntiCorrosion
                ' Each model name depends on the system's anti-corrosion setting; a missing set
                ' unit gives an empty name.
                systemMasterName = systemOuMaster.ModelName(antiCorrosion)
                systemMasterSet1Name = If(systemOuMaster.SetUnit1 IsNot Nothing, systemOuMaster.SetUnit1.ModelName(antiCorrosion), String.Empty)
                systemMasterSet2Name = If(systemOuMaster.SetUnit2 IsNot Nothing, systemOuMaster.SetUnit2.ModelName(antiCorrosion), String.Empty)
                systemMasterSet3Name = If(systemOuMaster.SetUnit3 IsNot Nothing, systemOuMaster.SetUnit3.ModelName(antiCorrosion), String.Empty)
                systemMasterSet4Name = If(systemOuMaster.SetUnit4 IsNot Nothing, systemOuMaster.SetUnit4.ModelName(antiCorrosion), String.Empty)
                systemMasterSet5Name = If(systemOuMaster.SetUnit5 IsNot Nothing, systemOuMaster.SetUnit5.ModelName(antiCorrosion), String.Empty)
                ' The main unit is added with quantity 1 and a price. AddOuList compares this name
                ' with the master's anti-corrosion name to choose which price column to use.
                Me.AddOuList(Model.GlobalModule.UnitPriceObjectKeys.OutdoorUnit, systemOuMaster.Key, systemMasterName, systemOuMaster.Division.DivisionName, ts)

                ' Electrical values come from the main master only; they are not summed over the
                ' set units.
                _values.OuMOCP = systemOuMaster.MOCAP
                _values.OuMCA = systemOuMaster.MCA

                ' Set units are listed only when the system has a set outdoor unit and the master
                ' is flagged as a set. SetUnit1 is read without a check, so a flagged master needs
                ' one; units 2 to 5 are optional.
                If TubingSystem.SetOutdoorUnit IsNot Nothing AndAlso systemOuMaster.SetFlag Then
                    Me.AddOuList(systemMasterSet1Name, systemOuMaster.SetUnit1.Division.DivisionName, systemOuMaster.SetUnit1.CapacityCode, ts)
                    If systemOuMaster.SetUnit2 IsNot Nothing Then
                        Me.AddOuList(systemMasterSet2Name, systemOuMaster.SetUnit2.Division.DivisionName, systemOuMaster.SetUnit2.CapacityCode, ts)
                    End If
                    If systemOuMaster.SetUnit3 IsNot Nothing Then
                        Me.AddOuList(systemMasterSet3Name, systemOuMaster.SetUnit3.Division.DivisionName, systemOuMaster.SetUnit3.CapacityCode, ts)
                    End If
                    If systemOuMaster.SetUnit4 IsNot Nothing Then
                        Me.AddOuList(systemMasterSet4Name, systemOuMaster.SetUnit4.Division.DivisionName, systemOuMaster.SetUnit4.CapacityCode, ts)
                    End If
                    If systemOuMaster.SetUnit5 IsNot Nothing Then
                        Me.AddOuList(systemMasterSet5Name, systemOuMaster.SetUnit5.Division.DivisionName, systemOuMaster.SetUnit5.CapacityCode, ts)
                    End If

                End If
            End If
        End If
        '<<< #3768

        '   登録されている室外ユニットのオプション
        Dim ouList As New List(Of Model.OutdoorUnit)
        ' Outdoor units for the option lookup come from the system's list. For large PAC systems
        ' without that list, they come from the three large PAC positions.
        If Me.TubingSystem.OutdoorUnits IsNot Nothing AndAlso Me.TubingSystem.OutdoorUnits.Count > 0 Then
            ouList.AddRange(Me.TubingSystem.OutdoorUnits)
        ElseIf Me.TubingSystem.isLargePAC Then
            For i As Model.GlobalModule.LargePACSysPos = 0 To 2
                If Me.TubingSystem.LargePACUnits(i).Units.Count > 0 Then
                    ouList.AddRange(Me.TubingSystem.LargePACUnits(i).Units)
                End If
            Next
        End If
        If ouList.Any Then

            ' Each option board entry counts once with quantity 1; the same model across units
            ' merges into one summed accessory quantity.
            For Each bl As Model.OutdoorUnit In ouList
                For Each kv As KeyValuePair(Of Integer, Model.FixedOutdoorUnit_Option) In bl.OptionBords
                    '   一律1とする
                    '   最大のMOCPが影響を受ける
                    Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.OutdoorOption, kv.Value.Key, kv.Value.ModelNumber, kv.Value.Name, 1)
                Next
            Next
            ' Options carry explicit quantities keyed by option key. Only positive quantities are
            ' added, so 0 or negative entries are ignored.
            For Each bl As Model.OutdoorUnit In ouList
                For Each kv As KeyValuePair(Of Model.FixedOutdoorUnit_Option2, Dictionary(Of Integer, Integer)) In bl.Options
                    For Each op As KeyValuePair(Of Integer, Integer) In kv.Value
                        ' Looked up in the fixed option table by key, so that key must exist
                        ' there.
                        Dim option1 As Model.FixedOutdoorUnit_Option = Model.FixedDatas.OutdoorUnit_Options(op.Key)
                        Dim qty As Integer = op.Value
                        If qty > 0 Then
                            Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.OutdoorOption, option1.Key, option1.ModelNumber, option1.Name, qty)
                        End If
                    Next
                Next
            Next

        End If
        ' A blank size or wire text gets a resource note in its description, while the value cell
        ' itself stays blank.
        _values.OuProtectionDeviceSize = Me.TubingSystem.OutdoorUnits_ProtectionDevicesSize
        _values.OuWireOrAWG = Me.TubingSystem.OutdoorUnits_Wirecablesize_AWG
        If String.IsNullOrWhiteSpace(_values.OuProtectionDeviceSize) Then
            _values.OuProtectionDeviceSizeDescription = GetString("D0059F0018") '追加▲▲▲0706
        End If
        If String.IsNullOrWhiteSpace(_values.OuWireOrAWG) Then
            _values.OuWireOrAWGDescription = GetString("D0059F0018") '追加▲▲▲0422
        End If

        ' Indoor units drive the indoor, DX kit, controller, panel and accessory lines, plus the
        ' indoor MCA sum.
        If Me.TubingSystem.IndoorUnits Is Nothing = False Then
            Dim usePanelConTwoLine As Boolean = False
            Dim usableLc As New List(Of Object)
            ' usableLc collects the controllers named by the system's LC detail (the wireless
            ' sender and receiver, or the wired one) and its panel. Later steps use it to skip
            ' controllers and panels already accounted for.
            If Me.IsCustomStd(Me.TubingSystem) AndAlso Not Me.TubingSystem.LC_DifferCombi Then
                Dim lcDt As Model.FixedLCDetail_JP = Me.TubingSystem.LCDetailsJP
                If lcDt Is Nothing = False Then
                    Dim wired As Model.FixedRemoteController = Nothing
                    Dim wless As Model.FixedRemoteController = Nothing
                    Dim wlessRev As Model.FixedRemoteController = Nothing
                    wired = lcDt.GetRMCWired
                    wless = lcDt.GetRMCWlessSend
                    wlessRev = lcDt.GetRMCWlessRecv
                    If Me.TubingSystem.LC_UseWireless Then
                        If wless Is Nothing = False Then
                            usableLc.Add(wless)
                        End If
                        If wlessRev Is Nothing = False Then
                            usableLc.Add(wlessRev)
                        End If
                    Else
                        If wired Is Nothing = False Then
                            usableLc.Add(wired)
                        End If
                    End If
                    Dim panelKey As Integer = lcDt.PanelKey
                    If Model.FixedDatas.IndoorUnit_Options.Contains(panelKey) Then
                        Dim panelcon As Model.FixedIndoorUnit_Option = Model.FixedDatas.IndoorUnit_Options(panelKey)
                        If panelcon Is Nothing = False Then
                            usableLc.Add(panelcon)
                        End If
                    End If
                End If
            End If
            For Each iu As Model.IndoorUnit In Me.TubingSystem.IndoorUnits.GetIndoorUnits
                ' Units without a master or a master division are skipped entirely, including
                ' their accessories and MCA.
                If iu.Master(False) IsNot Nothing AndAlso iu.MasterDivision IsNot Nothing Then
                    ' DX kits that are not LC masters list their controllers and valves in the DX
                    ' section instead of an indoor unit line.
                    If iu.IsDxKit AndAlso iu.Master(False).isLC = False Then
                        Dim dzKit As Model.FixedDXKit_Detail = Model.FixedDatas.DXKit_Details.GetItem(iu.Master(False).Key)
                        If dzKit IsNot Nothing Then
                            '   [SubCooling]
                            '   [Valve]
                            For Each ctrl As Model.FixedDXKit_Detail In dzKit.Controllers
                                ' Controllers get sortValue 0 and valves get the unit's capacity
                                ' code, which sets their order in updateDXKitItems.
                                Me.AddDxList(Model.GlobalModule.UnitPriceObjectKeys.SubCooling, ctrl.Key, ctrl.ModelName, ctrl.TypeName, 0)
                            Next
                            For Each valve As Model.FixedDXKit_Detail In dzKit.Valves
                                Me.AddDxList(Model.GlobalModule.UnitPriceObjectKeys.SubCooling, valve.Key, valve.ModelName, valve.TypeName, iu.Master(False).CapacityCode)
                            Next
                        End If
                    Else
                        Dim capacitystring As String
                        Dim modelDescription As String
                        ' VRF and FlexAir descriptions are prefixed with the capacity. With the
                        ' "0.0#" format, capacity code 2.5 gives "2.5HP " and 2 gives "2.0HP ".
                        ' The type name, not this description, is the sort key.
                        If TubingSystem.IsVRF OrElse TubingSystem.isFlexAir Then    'VRF, FlexAir
                            '凡例(HP) から (kW)表記へ
                            capacitystring = (iu.Master(False).CapacityCode).ToString("0.0#") & "HP "
                            ' In the Middle_East_Asia region build, the capacity code is converted
                            ' to the document's capacity unit and shown with that unit's text
                            ' instead of HP.
                            If GlobalModule.GetBuildRegionKey() = GlobalModule.FirstRegionKeys.Middle_East_Asia Then
                                Dim capacity As Decimal = _document.UnitSetting.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Capacity, iu.Master(False).CapacityCode)
                                capacitystring = capacity.ToString("0.0#") & _document.UnitSetting.GetUnitText(GlobalModule.PhysicalUnitType.Capacity, False) & " "
                            End If
                            modelDescription = capacitystring & iu.MasterDivision.TypeName.Replace(Environment.NewLine, "")    '>> #3353
                            Me.AddIuList(Model.GlobalModule.UnitPriceObjectKeys.IndoorUnit, iu.Master(False).Key, iu.Master(False).ModelName, modelDescription, iu.MasterDivision.TypeName, iu.Master(False).CapacityCode)
                        Else
                            ' Other units are listed only when the system is not large PAC and
                            ' IsCustomStd is False. Their description also serves as the sort type
                            ' name.
                            If (IsCustomStd(TubingSystem) = False AndAlso TubingSystem.isLargePAC = False) Then     '>> #3899 2021.10.29 :カスタム規格ではなかったら追加/ Largepacの場合、全ユニット出力 
                                modelDescription = iu.MasterDivision.TypeName.Replace(Environment.NewLine, "")    '>> #3353
                                Me.AddIuList(Model.GlobalModule.UnitPriceObjectKeys.IndoorUnit, iu.Master(False).Key, iu.Master(False).ModelName, modelDescription, modelDescription, iu.Master(False).CapacityCode)
                            End If
                        End If
                    End If

                    ' FlexAir stand units add each FlexAir sub-unit's first and second remote
                    ' controllers when those are set.
                    If iu.IsFlexAirStand Then
                        '   FxunittypeType
                        For Each flx As Model.IndoorUnit.FlexAirUnit In iu.FlexAirUnits.Values
                            If flx.Remocon1st IsNot Nothing Then
                                Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, flx.Remocon1st.Key, flx.Remocon1st.ModelNumber, flx.Remocon1st.Name, 1)
                            End If
                            If flx.Remocon2nd IsNot Nothing Then
                                Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, flx.Remocon2nd.Key, flx.Remocon2nd.ModelNumber, flx.Remocon2nd.Name, 1)
                            End If
                        Next
                    End If

                    ' Indoor accessories are listed unless IsJpCustomAccPanel reports them as a
                    ' custom panel for this system.
                    For Each ctrl As Model.FixedIndoorUnit_Option In iu.Accessories
                        If ctrl.IsJpCustomAccPanel(ts) = False Then
                            Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, ctrl.Key, ctrl.ModelNumber, ctrl.Name, 1)
                        End If
                    Next
                    ' The loop below follows three rules. When the unit has no built-in controller
                    ' and its group control is not grp_Y, the first controller found in usableLc
                    ' is skipped. The first controller identical to the unit's built-in controller
                    ' is skipped once, unless the system is custom with grp_Y control. Every other
                    ' controller is listed with quantity 1.
                    Dim firstcode As Boolean = False        '   1個目のリモコンはいつでも良い
                    Dim afterVal As Boolean = False         '   2個目リモコンは拡張カード以降は設定可能
                    For Each rmc As Model.FixedRemoteController In iu.RemoteControllers
                        If firstcode = False AndAlso iu.Master(False)?.IncludeRemoteController Is Nothing Then
                            If usableLc.Contains(rmc) AndAlso iu.GroupControl <> GlobalModule.GroupControlStats.grp_Y Then
                                firstcode = True
                                If rmc Is iu.Master(False)?.IncludeRemoteController Then
                                    afterVal = True
                                    '   2個目はいつでもOK
                                    Continue For
                                End If
                                Continue For
                            End If
                        End If
                        If afterVal = False Then
                            If rmc Is iu.Master(False)?.IncludeRemoteController Then
                                If Me.TubingSystem.IsCustom = False OrElse iu.GroupControl <> GlobalModule.GroupControlStats.grp_Y Then
                                    afterVal = True
                                    '   2個目はいつでもOK
                                    Continue For
                                End If
                            End If
                        End If
                        Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, rmc.Key, rmc.ModelNumber, rmc.Name, 1)
                    Next
                    ' Wireless senders are listed except in the IsCustomStd branch when usableLc
                    ' holds them. In that case the first sender on a non-grp_Y unit is skipped
                    ' once per system, later ones are listed, and grp_Y units always list it.
                    If iu.WirelessSender IsNot Nothing Then
                        ''無線受光ユニット追加
                        If Me.IsCustomStd(Me.TubingSystem) Then
                            If usableLc.Contains(iu.WirelessSender) = False Then
                                Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, iu.WirelessSender.Key, iu.WirelessSender.ModelNumber, iu.WirelessSender.Name, 1)
                            Else
                                ''無線LC コントローラーの重複を避けるために１台までとする
                                If iu.GroupControl = Model.GlobalModule.GroupControlStats.grp_Y Then
                                    usePanelConTwoLine = True
                                End If
                                '       2022.02.16  本番環境 Tシリーズの場合、出荷2台目から無線LC用スイッチはパネル記号判定に影響する
                                If usePanelConTwoLine Then
                                    '   2個目以降
                                    Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, iu.WirelessSender.Key, iu.WirelessSender.ModelNumber, iu.WirelessSender.Name, 1)
                                Else
                                    usePanelConTwoLine = True
                                End If

                            End If
                        Else
                            Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, iu.WirelessSender.Key, iu.WirelessSender.ModelNumber, iu.WirelessSender.Name, 1)               '>>2022.01.19 BugID 28739
                        End If
                    End If

                    ' Schedule timers are listed as remote controllers, one per unit.
                    If iu.ScheduleTimer IsNot Nothing Then
                        Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, iu.ScheduleTimer.Key, iu.ScheduleTimer.ModelNumber, iu.ScheduleTimer.Name, 1)               '>>2022.01.19 BugID 28739
                    End If

                    ' The panel is the unit's ceiling panel, else the master's default panel, else
                    ' the first non-null panel in the master's list. It is skipped only for LC
                    ' systems passing IsCustomStd whose usableLc already holds it.
                    If iu.Master(False).Panels IsNot Nothing AndAlso iu.Master(False).Panels.Count > 0 Then
                        Dim panelCon As Model.FixedIndoorUnit_Option = iu.CeilingPanel
                        If panelCon Is Nothing Then
                            panelCon = iu.Master(False).DefaultPanel
                        End If
                        If panelCon Is Nothing Then
                            panelCon = (From row As KeyValuePair(Of Integer, Model.FixedIndoorUnit_Option) In iu.Master(False).Panels Select rcd = row.Value Where rcd IsNot Nothing).FirstOrDefault
                        End If
                        If panelCon Is Nothing = False Then
                            Dim AddFlg As Boolean = True
                            If Me.TubingSystem.IsLC AndAlso Me.IsCustomStd(Me.TubingSystem) Then
                                '   日本国内のLC/パネコンの場合、使用を優先
                                If usableLc.Contains(panelCon) Then
                                    ''無線LC コントローラーの重複を避けるために１台までとする
                                    '' ≪修正≫ 2018/01/17
                                    AddFlg = False
                                End If
                            End If
                            If AddFlg Then
                                Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, panelCon.Key, panelCon.ModelNumber, panelCon.Name, 1)
                            End If
                        End If
                    End If

                    ' MCA is summed over every unit that reached here, using the document's cycle
                    ' setting; units skipped above add nothing.
                    _values.IuMCA += iu.Master(False).GetMCAValue(Me._document.Properties.Cycle)                    '2014/08/12冷暖区分を対応 元のプログラムに戻す

                End If
            Next
        End If
        _values.IuProtectionDeviceSize = Me.TubingSystem.IndoorUnits_ProtectionDevicesSize
        _values.IuWireOrAWG = Me.TubingSystem.IndoorUnits_Wirecablesize_AWG
        If String.IsNullOrWhiteSpace(_values.IuProtectionDeviceSize) Then
            _values.IuProtectionDeviceSizeDescription = GetString("D0059F0018") '追加▲▲▲0706

        End If
        If String.IsNullOrWhiteSpace(_values.IuWireOrAWG) Then
            _values.IuWireOrAWGDescription = GetString("D0059F0018") '追加▲▲▲0422

        End If

        ' Each ventilator adds a line sorted by maximum air volume, and puts its accessories,
        ' controllers and timer into the accessory list.
        If Me.TubingSystem.Ventilators Is Nothing = False Then
            For Each ventilator As Model.Ventilator In Me.TubingSystem.Ventilators
                Me.AddVentiList(Model.GlobalModule.UnitPriceObjectKeys.Ventilator, ventilator.Master.Key,
                                ventilator.Master.ModelName, ventilator.MasterDivision.TypeName, ventilator.Master.AirVolumeMax)
                For Each ctrl As Model.FixedIndoorUnit_Option In ventilator.Accessories
                    Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, ctrl.Key, ctrl.ModelNumber, ctrl.Name, 1)
                Next

                For Each rmc As Model.FixedRemoteController In ventilator.RemoteControllers
                    Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, rmc.Key, rmc.ModelNumber, rmc.Name, 1)
                Next
                If ventilator.ScheduleTimer IsNot Nothing Then
                    Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, ventilator.ScheduleTimer.Key, ventilator.ScheduleTimer.ModelNumber, ventilator.ScheduleTimer.Name, 1)
                End If
            Next
        End If

        'ERV Countの対応
        If Me.TubingSystem.ERVKits Is Nothing = False Then
            ' Each ERV kit adds one line plus its controllers and timer; ERV lines carry no sort
            ' value.
            For Each ervKit As Model.ERVKit In Me.TubingSystem.ERVKits
                Me.AddErvList(Model.GlobalModule.UnitPriceObjectKeys.ERV, ervKit.Master.Key, ervKit.Master.ModelName, ervKit.Master.TypeName)

                For Each rmc As Model.FixedRemoteController In ervKit.RemoteControllers
                    Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, rmc.Key, rmc.ModelNumber, rmc.Name, 1)
                Next
                If ervKit.ScheduleTimer IsNot Nothing Then
                    Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.RemoteController, ervKit.ScheduleTimer.Key, ervKit.ScheduleTimer.ModelNumber, ervKit.ScheduleTimer.Name, 1)
                End If
            Next
        End If

        ' Header joints count only for systems that are not large PAC and for which IsCustomStd is
        ' False. Entries without a master are skipped.
        If IsCustomStd(Me.TubingSystem) = False AndAlso TubingSystem.isLargePAC = False Then   '>> #3907 2021.11.08 : YJ仕様でない場合の追加/ LargePAC系統では含まれない
            If Me.TubingSystem.HeaderJoints IsNot Nothing Then
                For Each yj As Model.HeaderJoint In Me.TubingSystem.HeaderJoints

                    If yj.Master IsNot Nothing Then
                        Me.AddYjList(Model.GlobalModule.UnitPriceObjectKeys.YJoint, yj.Master.Key, yj.Master.Model, yj.Master.Description, 1)
                    End If

                Next
            End If
        End If
        ' FlexAir stand units that have an inner header add that header as a Y joint.
        For Each iu As Model.IndoorUnit In From u As Model.IndoorUnit In Me.TubingSystem.IndoorUnits
                                           Where u.IsFlexAirStand AndAlso u.FlexAirInnerHeader IsNot Nothing
            Me.AddYjList(Model.GlobalModule.UnitPriceObjectKeys.YJoint, iu.FlexAirInnerHeader.Key, iu.FlexAirInnerHeader.Model, iu.FlexAirInnerHeader.Description, 1)
        Next

        If Me.TubingSystem.OuConnectBranches Is Nothing = False Then
            For Each yj As Model.Branch In Me.TubingSystem.OuConnectBranches

                If yj.Master IsNot Nothing Then
                    Me.AddYjList(Model.GlobalModule.UnitPriceObjectKeys.Branch, yj.Master.Key, yj.Master.Model, yj.Master.Description, 1)
                End If

            Next
        End If
        'メモ:分岐数が1でも品番は出力する　（出力方針が電気情報は常に出力するため 2013/12/02）


        'MFSユニットの下流に接続されたDxInnerのDxInner分岐管
        If Me.TubingSystem.GetDxKitBranches Is Nothing = False Then
            ' DX kit branches come with a count that is passed as the quantity, so one call can
            ' add several.
            For Each yj As KeyValuePair(Of Model.FixedBranch, Integer) In Me.TubingSystem.GetDxKitBranches
                Me.AddYjList(Model.GlobalModule.UnitPriceObjectKeys.Branch, yj.Key.Key, yj.Key.Model, yj.Key.Description, yj.Value)
            Next
        End If

        ' Each FlexAir inner branch adds one.
        For Each iu As Model.IndoorUnit In From u As Model.IndoorUnit In Me.TubingSystem.IndoorUnits
                                           Where u.IsFlexAirStand AndAlso u.FlexAirInnerBranch.Any
            For Each yj As Model.FixedBranch In iu.FlexAirInnerBranch
                Me.AddYjList(Model.GlobalModule.UnitPriceObjectKeys.Branch, yj.Key, yj.Model, yj.Description, 1)
            Next
        Next

        '--------------------START 電気情報アウトプット不具合対応 2018/09/15 -----------------------------
        If Not Me.IsCustomStd(Me.TubingSystem) AndAlso Not TubingSystem.isLargePAC Then
            If Me.TubingSystem.Branches Is Nothing = False Then
                ' When the system uses an LC branch kit, only the first branch with a master is
                ' listed, with quantity 1. Otherwise every branch with a master is listed.
                Dim flg As Boolean = ts.IsLCBranchKit
                For Each yj As Model.Branch In Me.TubingSystem.Branches

                    If yj.Master IsNot Nothing Then
                        Me.AddYjList(Model.GlobalModule.UnitPriceObjectKeys.Branch, yj.Master.Key, yj.Master.Model, yj.Master.Description, 1)
                        If flg Then
                            Exit For
                        End If
                    End If

                Next
            End If
        End If
        '--------------------END 電気情報アウトプット不具合対応 2018/09/15 -----------------------------
        If Me.TubingSystem.FlowSelectors Is Nothing = False Then
            For Each ctrl As Model.FlowSelector In Me.TubingSystem.FlowSelectors
                ' A flow selector with a downstream DX unit is replaced by that unit's inner flow
                ' selector units; otherwise its own master is listed.
                Dim DxInnerIu As Model.IndoorUnit = ctrl.GetDownStreamDx
                If DxInnerIu Is Nothing Then
                    Me.AddMfsList(Model.GlobalModule.UnitPriceObjectKeys.InnerFlowSelector, ctrl.Master.Key, ctrl.Master.Model, ctrl.Master.Description)
                Else
                    For Each mfs As Model.FixedFlowSelector In DxInnerIu.GetDxInnerFsUnits
                        Me.AddMfsList(Model.GlobalModule.UnitPriceObjectKeys.InnerFlowSelector, mfs.Key, mfs.Model, mfs.Description)
                    Next
                End If
            Next
        End If

        If Me.TubingSystem.LeakDetectorIFs Is Nothing = False Then
            ' Leak detector IF masters with a nonblank model name go into the leak detector IF list,
            ' their leak detector and options into the accessory list.
            For Each ctrl As Model.LeakDetectorIF In Me.TubingSystem.LeakDetectorIFs
                If ctrl.Master IsNot Nothing Then
                    If String.IsNullOrWhiteSpace(ctrl.Master.ModelName) = False Then
                        Me.AddLdIFList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, ctrl.Master.Key, ctrl.Master.ModelName, ctrl.Master.Description)
                        If ctrl.Master.LeakDetector IsNot Nothing Then
                            If String.IsNullOrWhiteSpace(ctrl.Master.LeakDetector.ModelNumber) = False Then
                                Dim opt1 As Model.FixedIndoorUnit_Option = ctrl.Master.LeakDetector
                                Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, opt1.Key, opt1.ModelNumber, opt1.Name, 1)
                            End If
                        End If
                        For Each acc As Model.FixedIndoorUnit_Option In ctrl.Options
                            Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, acc.Key, acc.ModelNumber, acc.Name, 1)
                        Next
                    End If
                End If
            Next
        End If

        ' PMV kits with a nonblank model name go into accessories under the PMV price key.
        If Me.TubingSystem.PMVKits Is Nothing = False Then   '>> #3150
            For Each ctrl As Model.PmvKit In Me.TubingSystem.PMVKits
                If ctrl.Master IsNot Nothing Then
                    If String.IsNullOrWhiteSpace(ctrl.Master.ModelName) = False Then
                        Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.PMV, ctrl.Master.Key, ctrl.Master.ModelName, ctrl.Master.Description, 1)     '>> #2891 2022.09.28
                    End If
                End If
            Next
        End If

        ' Shutoff valves that have a model add the valve, its options and its leak detectors to
        ' accessories.
        If Me.TubingSystem.ShutoffValves Is Nothing = False Then   '>> #3150
            For Each ctrl As Model.ShutoffValve In Me.TubingSystem.ShutoffValves
                If ctrl.Master IsNot Nothing Then
                    If String.IsNullOrWhiteSpace(ctrl.Master.Model) = False Then
                        Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.Valve, ctrl.Master.Key, ctrl.Master.Model, ctrl.Master.Description, 1)
                        For Each acc As Model.FixedIndoorUnit_Option In ctrl.Options
                            Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, acc.Key, acc.ModelNumber, acc.Name, 1)
                        Next
                        For Each lc As Model.FixedIndoorUnit_Option In ctrl.LeakDetectors
                            Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, lc.Key, lc.ModelNumber, lc.Name, 1)
                        Next
                    End If
                End If
            Next
        End If

        ' A second pass over the same flow selectors adds their options and leak detectors,
        ' whether or not the selector itself was replaced by DX units above.
        If Me.TubingSystem.FlowSelectors Is Nothing = False Then
            For Each ctrl As Model.FlowSelector In Me.TubingSystem.FlowSelectors
                For Each acc As Model.FixedIndoorUnit_Option In ctrl.Options
                    Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, acc.Key, acc.ModelNumber, acc.Name, 1)
                Next
                For Each lc As Model.FixedIndoorUnit_Option In ctrl.LeakDetectors
                    Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.InnerOption, lc.Key, lc.ModelNumber, lc.Name, 1)
                Next
            Next
        End If
        If Me.TubingSystem.BallValves Is Nothing = False Then
            Dim BallValveName As String = GetString("D0001F0230")
            For Each ctrl As Model.BallValve In Me.TubingSystem.BallValves
                ' Ball valves have no master key, so each is added under the None price key with
                ' key 0, which makes GetPrice match by description. They all share one resource
                ' name, so they merge into one accessory line whose quantity is the valve count.
                Me.AddAcList(Model.GlobalModule.UnitPriceObjectKeys.None, 0, BallValveName, BallValveName, 1)
            Next
        End If

        ' Branch tubes, outdoor connection tubes, large PAC outdoor tubes, vertical tubes, DX kit
        ' inner tubes and FlexAir inner tubes all feed AddPlList, merged by diameter.
        If Me.TubingSystem.Tubes Is Nothing = False Then
            For Each pn As Model.Tube In Me.TubingSystem.Tubes
                Me.AddPlList(Model.GlobalModule.UnitPriceObjectKeys.Piping, pn.Type, pn.BasePipes, pn.Length)
            Next
        End If

        If Me.TubingSystem.OuConnectTubes Is Nothing = False Then
            For Each pn As Model.Tube In Me.TubingSystem.OuConnectTubes
                Me.AddPlList(Model.GlobalModule.UnitPriceObjectKeys.Piping, pn.Type, pn.BasePipes, pn.Length)
            Next
        End If

        If Me.TubingSystem.isLargePAC Then '   2015.05.12
            For i As Model.GlobalModule.LargePACSysPos = 0 To 2
                If Me.TubingSystem.LargePACUnits(i).OuTubes.Count > 0 Then
                    For Each pn As Model.Tube In Me.TubingSystem.LargePACUnits(i).OuTubes
                        Me.AddPlList(Model.GlobalModule.UnitPriceObjectKeys.Piping, pn.Type, pn.BasePipes, pn.Length)
                    Next
                End If
            Next
        End If

        For Each pn As Model.Tube In Me.TubingSystem.VerticalTubes
            ''   分岐接続
            Me.AddPlList(Model.GlobalModule.UnitPriceObjectKeys.Piping, pn.Type, pn.BasePipes, pn.Length)
        Next


        ''DxKit 冷媒管 2014/10/21 
        For Each iu As Model.IndoorUnit In Me.TubingSystem.IndoorUnits
            If iu.IsDxKit Then
                ' Each DX inner tube gives its suction size as the gas size plus its liquid size;
                ' the discharge size stays 0, so AddPlList adds no discharge row.
                iu.SetDxInnerTubes(False, 0)
                For Each tb As Model.IndoorUnit.DxInnerTube In iu.DxDetailTubes.Values
                    Dim ps As New Model.Tube.PipeSize
                    ps.Gaz = tb.SuctionSize
                    ps.Liquid = tb.LiquidSize
                    Me.AddPlList(Model.GlobalModule.UnitPriceObjectKeys.Piping, tb.WayType, ps, tb.Length)
                Next
            End If
            Dim iuFlex As Model.IndoorUnit = iu
            If iuFlex.IsFlexAirStand Then
                For Each tb As Model.IndoorUnit.FlexAirTube In iuFlex.FlexAirInnerTubes.Values
                    Dim ps As New Model.Tube.PipeSize
                    ps.Gaz = tb.SuctionSize
                    ps.Liquid = tb.LiquidSize
                    ' FlexAir tubes are passed as Liquid type, so AddPlList never adds a discharge
                    ' row for them.
                    Me.AddPlList(Model.GlobalModule.UnitPriceObjectKeys.Piping, Model.GlobalModule.TubeTypes.Liquid, ps, tb.Length)
                Next
            End If
        Next


        '冷媒チャージ量
        Me.AddRcaList(ts)


        '室外設計条件
        _values.CoolingDB = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Temperature, Me.TubingSystem.OuterDesignCondition.DB.Cooling, False, False)
        ' Design temperatures are stored as display text in the document's temperature unit: dry
        ' bulb for cooling and wet bulb for heating.
        _values.HeatingWB = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Temperature, Me.TubingSystem.OuterDesignCondition.WB.Heating, False, False)


        'メモ
        _values.Notes = Me.TubingSystem.Note

    End Sub

    ''' <summary>
    ''' Adds a priced outdoor line with quantity 1, keyed by model. A second call with the same
    ''' model adds 1 to the quantity and replaces the rest of the entry.
    ''' </summary>
    Private Sub AddOuList(objKey As Model.GlobalModule.UnitPriceObjectKeys, key As Integer, model As String, description As String, ts As Model.TubingSystem)
        Dim isAntiCorrosion As Boolean = False
        Const qty As Integer = 1
        Dim value As New ItemValue

        If IsCustomStd(ts) = True Then  '>> #3343 2021.08.20
            value.Model = ts.GetSetNumber
        Else
            value.Model = model
        End If

        ''   室外本体は数量を1に
        value.Quantity = qty
        ' Anti-corrosion pricing applies when the model name passed in equals the master's
        ' anti-corrosion name. GetPrice then returns the anti-corrosion price column.
        If FixedDatas.OutdoorUnits.Contains(key) AndAlso FixedDatas.OutdoorUnits.Item(key).AntiCorrosionName = model Then
            isAntiCorrosion = True
        End If
        value.UnitPrice = Me.GetPrice(objKey, key.ToString, description, isAntiCorrosion)
        value.IsPriceOut = True
        ' Nothing sets the Decimal to 0, which sorts this main line ahead of any set unit with a
        ' positive capacity code.
        value.sortValue = Nothing
        If IsCustomStd(TubingSystem) Then      '>> #3343 2021.08.20
            value.Description = description
        Else
            value.Description = description
        End If
        With _values
            If .OuList.ContainsKey(value.Model) Then
                value.Quantity += .OuList(value.Model).Quantity
                .OuList(value.Model) = value
            Else
                .OuList.Add(value.Model, value)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds an unpriced set-unit line: Quantity stays 0 and IsPriceOut stays False, so
    ''' updateOutdoorUnits leaves quantity and price blank. The key joins model and description with
    ''' a tab, so the same model with another description gets its own row, while an exact repeat
    ''' replaces the entry instead of adding to it.
    ''' </summary>
    Private Sub AddOuList(model As String, description As String, capacityCode As Decimal, ts As Model.TubingSystem)
        Dim value As New ItemValue
        If IsCustomStd(ts) = True Then  '>> #3343 2021.08.20
            value.Model = ts.GetSetNumber
        Else
            value.Model = model
        End If

        value.IsPriceOut = False

        value.Description = description
        value.sortValue = CDec(capacityCode)

        With _values
            If .OuList.ContainsKey(value.Model & vbTab & value.Description) Then
                .OuList(value.Model & vbTab & value.Description) = value
            Else
                .OuList.Add(value.Model & vbTab & value.Description, value)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Indoor lines merge by model. The quantity grows by 1 per call, and every other field,
    ''' including the freshly looked-up price, comes from the latest call; three units of one model
    ''' give one row with quantity 3.
    ''' </summary>
    Private Sub AddIuList(objKey As Model.GlobalModule.UnitPriceObjectKeys, key As Integer, model As String, description As String, typeName As String, capacityCode As Decimal)
        Dim value As New ItemValue
        value.Model = model
        value.Quantity = 1
        value.UnitPrice = Me.GetPrice(objKey, key.ToString, description)
        value.Description = description
        value.StringSortValue = typeName
        value.sortValue = CDec(capacityCode)
        With _values
            If .IuList.ContainsKey(value.Model) Then
                value.Quantity += .IuList(value.Model).Quantity
                .IuList(value.Model) = value '値を加算処理　28485划一
            Else
                .IuList.Add(value.Model, value)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same merge rule as AddIuList, with the capacity code as the sort value.
    ''' </summary>
    Private Sub AddDxList(objKey As Model.GlobalModule.UnitPriceObjectKeys, key As Integer, model As String, description As String, capacityCode As Decimal)
        Dim value As New ItemValue
        value.Model = model
        value.Quantity = 1
        value.UnitPrice = Me.GetPrice(objKey, key.ToString, description)
        value.Description = description
        value.sortValue = CDec(capacityCode)
        With _values
            If .DxList.ContainsKey(value.Model) Then
                value.Quantity += .DxList(value.Model).Quantity
                .DxList(value.Model) = value '値を加算処理　28485划一
            Else
                .DxList.Add(value.Model, value)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same merge rule; the sort value is the maximum air volume.
    ''' </summary>
    Private Sub AddVentiList(objKey As Model.GlobalModule.UnitPriceObjectKeys, key As Integer, model As String, description As String, airVolumeMax As Decimal)
        Dim value As New ItemValue
        value.Model = model
        value.Quantity = 1
        value.UnitPrice = Me.GetPrice(objKey, key.ToString, description)
        value.Description = description
        value.sortValue = CDec(airVolumeMax)
        With _values
            If .VentiList.ContainsKey(value.Model) Then
                value.Quantity += .VentiList(value.Model).Quantity
                .VentiList(value.Model) = value '値を加算処理　28485划一
            Else
                .VentiList.Add(value.Model, value)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same merge rule, without a sort value.
    ''' </summary>
    Private Sub AddErvList(objKey As Model.GlobalModule.UnitPriceObjectKeys, key As Integer, model As String, description As String)
        Dim value As New ItemValue
        value.Model = model
        value.Quantity = 1
        value.UnitPrice = Me.GetPrice(objKey, key.ToString, description)
        value.Description = description
        With _values
            If .ErvList.ContainsKey(value.Model) Then
                value.Quantity += .ErvList(value.Model).Quantity
                .ErvList(value.Model) = value '値を加算処理　28485划一
            Else
                .ErvList.Add(value.Model, value)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Quantity defaults to 1, but DX kit branch counts pass their own, and merging adds them;
    ''' counts 2 and 3 for one model give 5.
    ''' </summary>
    Private Sub AddYjList(objKey As Model.GlobalModule.UnitPriceObjectKeys, key As Integer, model As String, description As String, Optional quantity As Integer = 1)
        Dim value As New ItemValue
        value.Model = model
        value.Quantity = quantity
        value.UnitPrice = Me.GetPrice(objKey, key.ToString, description)
        value.Description = description
        With _values
            If .YjList.ContainsKey(value.Model) Then
                value.Quantity += .YjList(value.Model).Quantity
                .YjList(value.Model) = value '値を加算処理　28485划一
            Else
                .YjList.Add(value.Model, value)
            End If
        End With
    End Sub

    Private Sub AddMfsList(objKey As Model.GlobalModule.UnitPriceObjectKeys, key As Integer, model As String, description As String)
        Dim value As New ItemValue
        value.Model = model
        value.Quantity = 1
        value.UnitPrice = Me.GetPrice(objKey, key.ToString, description)
        value.Description = description
        With _values
            If .MfsList.ContainsKey(value.Model) Then
                value.Quantity += .MfsList(value.Model).Quantity
                .MfsList(value.Model) = value '値を加算処理　28485划一
            Else
                .MfsList.Add(value.Model, value)
            End If
        End With
    End Sub

    Private Sub AddLdIFList(objKey As Model.GlobalModule.UnitPriceObjectKeys, key As Integer, model As String, description As String)
        Dim value As New ItemValue
        value.Model = model
        value.Quantity = 1
        value.UnitPrice = Me.GetPrice(objKey, key.ToString, description)
        value.Description = description
        With _values
            If .LdIFList.ContainsKey(value.Model) Then
                value.Quantity += .LdIFList(value.Model).Quantity
                .LdIFList(value.Model) = value '値を加算処理　28485划一
            Else
                .LdIFList.Add(value.Model, value)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Merges by model like the others, but keeps the unit price from the first addition of that
    ''' model instead of the latest lookup.
    ''' </summary>
    Private Sub AddAcList(objKey As Model.GlobalModule.UnitPriceObjectKeys, key As Integer, model As String, description As String, Optional quantity As Integer = 1)
        Dim value As New ItemValue
        value.Model = model
        value.Quantity = quantity
        value.UnitPrice = Me.GetPrice(objKey, key.ToString, description)
        value.Description = description
        With _values
            If .AcList.ContainsKey(value.Model) Then
                value.Quantity += .AcList(value.Model).Quantity
                value.UnitPrice = .AcList(value.Model).UnitPrice
                .AcList(value.Model) = value '値を加算処理　28485划一
            Else
                .AcList.Add(value.Model, value)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Splits one tube into up to three diameter rows: its gas size, its liquid size and, unless
    ''' the tube type is Liquid, its discharge size; zero sizes add nothing. A length-10 tube with
    ''' gas 15.88 and liquid 9.52 adds 10 to both rows. A later length-5 tube with gas 9.52 then
    ''' makes the 9.52 row TotalLength 15, GasSide 5 and LiquidSize 10.
    ''' </summary>
    Private Sub AddPlList(objKey As Model.GlobalModule.UnitPriceObjectKeys, pipeType As Model.GlobalModule.TubeTypes,
                          pipeSize As Model.Tube.PipeSize, length As Decimal)
        With _values
            '>>> #3466 2021.08.20
            '配管サイズが0の時は追加しない
            If Decimal.Compare(pipeSize.Gaz, 0) <> 0 Then
                '' 配管部材
                Dim value As New PipingLengthItemValue
                ' Diameter text and unit price are recomputed on every call; for an existing row
                ' they come from the same diameter, so only the lengths change.
                value.PipeDiameter = Model.FixedDatas.GetPipeDiameterText(_document, pipeSize.Gaz, False)
                value.TotalLength = length
                value.UnitPrice = Me.GetPrice(objKey, Me.GetPipingKey(pipeSize.Gaz).ToString, "")
                value.GasSide = length
                ' The new value starts with only the current side set, then adds all four running
                ' totals from the stored row before replacing it.
                If .PlList.ContainsKey(pipeSize.Gaz) Then
                    value.TotalLength += .PlList(pipeSize.Gaz).TotalLength
                    value.GasSide += .PlList(pipeSize.Gaz).GasSide
                    value.DischargeSide += .PlList(pipeSize.Gaz).DischargeSide
                    value.LiquidSize += .PlList(pipeSize.Gaz).LiquidSize

                    .PlList(pipeSize.Gaz) = value
                Else
                    .PlList.Add(pipeSize.Gaz, value)
                End If
            End If
            If Decimal.Compare(pipeSize.Liquid, 0) <> 0 Then
                Dim value As New PipingLengthItemValue
                value.PipeDiameter = Model.FixedDatas.GetPipeDiameterText(_document, pipeSize.Liquid, False)
                value.TotalLength = length
                value.UnitPrice = Me.GetPrice(objKey, Me.GetPipingKey(pipeSize.Liquid).ToString, "")
                value.LiquidSize = length
                If .PlList.ContainsKey(pipeSize.Liquid) Then
                    value.TotalLength += .PlList(pipeSize.Liquid).TotalLength
                    value.GasSide += .PlList(pipeSize.Liquid).GasSide
                    value.DischargeSide += .PlList(pipeSize.Liquid).DischargeSide
                    value.LiquidSize += .PlList(pipeSize.Liquid).LiquidSize

                    .PlList(pipeSize.Liquid) = value
                Else
                    .PlList.Add(pipeSize.Liquid, value)
                End If
            End If
            If pipeType <> Model.GlobalModule.TubeTypes.Liquid Then
                If Decimal.Compare(pipeSize.Discharge, 0) <> 0 Then
                    Dim value As New PipingLengthItemValue      '2023/04/10 依頼による修正 (req#4925)
                    value.PipeDiameter = Model.FixedDatas.GetPipeDiameterText(_document, pipeSize.Discharge, False)
                    value.TotalLength = length
                    value.UnitPrice = Me.GetPrice(objKey, Me.GetPipingKey(pipeSize.Discharge).ToString, "")
                    value.DischargeSide = length
                    If .PlList.ContainsKey(pipeSize.Discharge) Then
                        value.TotalLength += .PlList(pipeSize.Discharge).TotalLength
                        value.GasSide += .PlList(pipeSize.Discharge).GasSide
                        value.DischargeSide += .PlList(pipeSize.Discharge).DischargeSide
                        value.LiquidSize += .PlList(pipeSize.Discharge).LiquidSize

                        .PlList(pipeSize.Discharge) = value
                    Else
                        .PlList.Add(pipeSize.Discharge, value)
                    End If
                End If
            End If

            '<<< #3466

        End With
    End Sub

    ''' <summary>
    ''' Normal systems get two rows from the first outdoor master found, which is the set unit or
    ''' else the first outdoor unit. The first row holds the distance-dependent share and is
    ''' unpriced; the second holds the distance-independent charge, priced by the system key. With
    ''' AdditionalChargeAmount(True) = 5.0 and (False) = 3.2, the rows show 1.8 and 3.2 and
    ''' TotalAmount grows by 5.0.
    ''' </summary>
    Private Sub AddRcaList(ts As Model.TubingSystem)
        ''TNO;#2501 VRF（W）の場合には引き計算の値を設定する。 
        If ts.isLargePAC Then
            Call AddLargePacTrcaList(ts)
        Else
            Dim systemOu As Model.FixedOutdoorUnit = Nothing
            If ts.SetOutdoorUnit IsNot Nothing Then
                systemOu = ts.SetOutdoorUnit
            ElseIf ts.OutdoorUnits Is Nothing = False AndAlso ts.OutdoorUnits.Count > 0 Then
                systemOu = ts.OutdoorUnits.ItemAt(0).Master
            ElseIf ts.isLargePAC Then
                systemOu = ts.LargePACDetail.OutdoorUnit
            End If
            If systemOu IsNot Nothing Then
                Dim addAmount As Double = ts.AdditionalChargeAmount(True)

                Dim addAmountNotCheckDistance As Double = ts.AdditionalChargeAmount(False)  '桁上げしない、、配管の長さを考慮しない最大充填量

                Dim amountTotal As Double = addAmount - addAmountNotCheckDistance      '   OutdoorUnit_Options
                Dim amount As New RefrigerantChargeAmountItemValue
                amount.Refrigerant = GetString("D0019F0003")
                amount.Amount = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.RefrigerantAmount, CDec(amountTotal), False, False)
                amount.Description = GetString("D0059F0003")
                ' The master's model name becomes the remarks text shown when remark output is on.
                amount.remarks = systemOu.ModelName
                _values.RcaList.Add(amount)

                Dim amount2 As New RefrigerantChargeAmountItemValue() '2018/01/27 追加 原因：一部　Xシリーズのシステムで初期充填量が極小で表示されなくなった不具合対応
                GetTSPrice(GlobalModule.UnitPriceObjectKeys.InnerOption, ts.Key)
                amount2.Refrigerant = GetString("D0059F0004")
                amount2.Amount = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.RefrigerantAmount, CDec(addAmountNotCheckDistance), False, False)
                ' Only this row carries a quantity and a unit price, so its charge amount is the
                ' one that gets priced.
                amount2.Quantity = CDec(addAmountNotCheckDistance)
                amount2.UnitPrice = GetTSPrice(GlobalModule.UnitPriceObjectKeys.InnerOption, ts.Key)
                amount2.Description = GetString("D0059F0005")
                _values.RcaList.Add(amount2)

                _values.TotalAmount += addAmount
            End If
        End If
    End Sub

    '追加▲▲0809
    Private Sub AddLargePacTrcaList(ts As Model.TubingSystem)
        ' Adds two rows per large PAC outdoor unit, the initial charge and then the additional
        ' charge, and sums both into TotalAmount for every unit. Only the first unit's additional
        ' row gets a quantity (the system's AdditionalChargeAmount(False)) and a system price.
        ' Initial charges 10 and 12 with additional charges 2 and 3 give four rows and a total of
        ' 27.
        If ts.isLargePAC Then
            Dim first As Boolean = True
            For Each unit As Model.GlobalModule.LargePAC_SplitRefInfo In ts.GetLargePac_SplitRefInfo()
                Dim amount As New RefrigerantChargeAmountItemValue
                amount.Refrigerant = unit.CaptionOU
                amount.Amount = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.RefrigerantAmount, unit.OuInithiaiCharge, False, False)
                ' hidePrice is True from the second unit on, so updateTotalRefrigerantChargeAmount
                ' writes no price for those rows.
                amount.hidePrice = Not first
                amount.Description = unit.DescriptOU
                amount.remarks = unit.OuModelName
                _values.RcaList.Add(amount)
                _values.TotalAmount += Convert.ToDouble(unit.OuInithiaiCharge)
                Dim amount2 As New RefrigerantChargeAmountItemValue
                amount2.Refrigerant = unit.CaptionAddRef
                amount2.Amount = _document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.RefrigerantAmount, unit.AddCharge, False, False)
                amount2.hidePrice = Not first
                If first Then
                    amount2.Quantity = CDec(ts.AdditionalChargeAmount(False))
                    amount2.UnitPrice = GetTSPrice(GlobalModule.UnitPriceObjectKeys.InnerOption, ts.Key)
                End If
                amount2.Description = unit.DescriptAddRef
                _values.RcaList.Add(amount2)
                _values.TotalAmount += Convert.ToDouble(unit.AddCharge)
                first = False
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the first piping diameter key whose Diameter equals the value exactly, or 0 when
    ''' none does. The key text is then used as the master key for piping prices.
    ''' </summary>
    Private Function GetPipingKey(diameter As Decimal) As Integer
        For Each id As Integer In Model.FixedDatas.Piping_Diameters.Keys
            If Model.FixedDatas.Piping_Diameters.Item(id).Diameter = diameter Then
                Return id
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Scans every pricing entry and keeps the last match, so a later duplicate overrides an
    ''' earlier one. Entries with a null or empty master key are ignored. With a real object key,
    ''' entries match on object key and master key; with None they match on object key and
    ''' description. Returns 0 when prices are hidden or nothing matches.
    ''' </summary>
    Private Function GetPrice(objectTypeKey As Model.GlobalModule.UnitPriceObjectKeys, masterDataKey As String, description As String, Optional antiCorrosion As Boolean = False) As Decimal
        Dim price As Decimal = 0
        If Me.IsShowPrice Then
            For Each pr As Model.UnitPricingData In _document.Properties.QuotationData.UnitPricingDatas
                If pr.masterDataKey Is Nothing = False AndAlso pr.masterDataKey.Length <> 0 Then
                    If objectTypeKey <> Model.GlobalModule.UnitPriceObjectKeys.None Then
                        If pr.objectKey = objectTypeKey AndAlso pr.masterDataKey = masterDataKey Then
                            ' antiCorrosion selects the anti-corrosion price column; only
                            ' AddOuList passes True.
                            If antiCorrosion Then
                                price = pr.antiCorrosionPrice
                            Else
                                price = pr.price
                            End If
                        End If
                    Else
                        If pr.objectKey = objectTypeKey AndAlso pr.description = description Then
                            If antiCorrosion Then
                                price = pr.antiCorrosionPrice
                            Else
                                price = pr.price
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return price
    End Function
    ''' <summary>
    ''' Looks up a price by tubing system key rather than master key and, unlike GetPrice, returns
    ''' the first match. Entries with a null or empty master key are still skipped.
    ''' </summary>
    Private Function GetTSPrice(objectTypeKey As Model.GlobalModule.UnitPriceObjectKeys, tsDataKey As Integer) As Decimal
        If Not Me.IsShowPrice Then
            Return 0
        End If
        For Each pr As Model.UnitPricingData In _document.Properties.QuotationData.UnitPricingDatas
            If pr.masterDataKey Is Nothing = False AndAlso pr.masterDataKey.Length <> 0 Then
                If pr.objectKey = objectTypeKey AndAlso pr.tubingSystemKey = tsDataKey Then
                    Return pr.price
                End If
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Line total with markup: quantity × price × (1 + MarkUp / 100), rounded to the currency's
    ''' decimals. For 3 × 100 with a MarkUp of 10, this gives 300 × 1.1 = 330. A zero quantity or
    ''' price returns 0 without rounding.
    ''' </summary>
    Private Function GetMarkupTotal(quantity As Decimal, price As Decimal) As Decimal
        Dim total As Decimal = 0
        If Decimal.Compare(quantity, 0) <> 0 AndAlso Decimal.Compare(price, 0) <> 0 Then
            Dim Value_Markup As Decimal = 1 + _document.Properties.QuotationData.MarkUp / 100
            total = Model.ConvertValue.Round(quantity * price * Value_Markup, _document.UnitSetting.CurrencyDecimal)
        End If
        Return total
    End Function


End Class
