''' <summary>
''' Shows and edits a project's unit choices in a C1FlexGrid, with one row per physical quantity
''' holding a title, a unit picked from a drop-down and a decimal-places value. InitDatas builds one
''' combo-list cell style per quantity and keeps them in unitStyles, listing imperial units first
''' for North America and metric units first otherwise. LoadData calls InitDatas, fills a fixed row
''' layout from a Document or an AppConfig, and records the row indexes that the edit handlers later
''' check. BeforeEdit keeps most decimal cells read-only and remembers the old cell text, while
''' AfterEdit resets decimal counts and lets a ValueChanging handler veto a temperature unit change.
''' SaveData reads the same fixed rows back into a UnitSetting, so the row order in LoadData and
''' SaveData must stay in step.
''' </summary>
Public Class UnitSettiongControl
    ''' <summary>
    ''' Raised from grid_AfterEdit only when the temperature row's unit changes; a handler that sets
    ''' IsCancel on the args makes the grid put the old unit text back.
    ''' </summary>
    Public Event ValueChanging(sender As Object, args As ValueChangingEventArgs)
    ''' <summary>
    ''' Cell styles keyed by the integer value of a PhysicalUnitType, or by NoEdit or LimitDensity.
    ''' InitDatas fills it, and LoadData's lookups rely on InitDatas having added every key first.
    ''' </summary>
    Private unitStyles As Dictionary(Of Integer, C1.Win.C1FlexGrid.CellStyle)
    ''' <summary>
    ''' Key and style name for the greyed, right-aligned style put on decimal cells that are shown
    ''' but not editable; the style only changes the look, and the actual lock is in grid_BeforEdit.
    ''' </summary>
    Private Const NoEdit As Integer = 999
    ''' <summary>
    ''' Key for the density drop-down style, which has no PhysicalUnitType of its own. Like NoEdit,
    ''' it shares unitStyles with PhysicalUnitType values, so both must stay distinct from every
    ''' enum value added there or Dictionary.Add throws ArgumentException.
    ''' </summary>
    Private Const LimitDensity As Integer = 10000
    Private Const NoDig As String = "- "
    ''' <summary>
    ''' Grid column indexes 0, 1 and 2 (title text, unit drop-down and decimal places); every grid
    ''' access in this class uses these values.
    ''' </summary>
    Public Enum Cols
        UnitTitle
        UnitName
        DecimalLength
    End Enum
    ''' <summary>
    ''' Row indexes set by LoadData and compared with e.Row in the edit handlers; they stay 0 until
    ''' LoadData runs with a non-null source.
    ''' </summary>
    Private _tempRow As Integer = 0
    Private _capacityRow As Integer = 0
    Private _lengthRow As Integer = 0
    Private _currencyRow As Integer = 0
    ''' <summary>
    ''' Density row index, public unlike the others; LoadData sets it to 10 with the current row
    ''' layout.
    ''' </summary>
    Public DensityRow As Integer = 0
    ''' <summary>
    ''' Cell text captured in grid_BeforEdit just before an edit starts, so that grid_AfterEdit can
    ''' report the previous temperature unit even though the cell already holds the new text.
    ''' </summary>
    Private _gridEditBeforeValue As String = ""

    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()
        unitStyles = New Dictionary(Of Integer, C1.Win.C1FlexGrid.CellStyle)

        ' Column captions come from resource strings, so the header text follows the active
        ' language.
        Me.grid.Cols(Cols.UnitTitle).Caption = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0045F0063")
        Me.grid.Cols(Cols.UnitName).Caption = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0045F0051")
        Me.grid.Cols(Cols.DecimalLength).Caption = MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0045F0052")

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。

    End Sub

    ''' <summary>
    ''' Builds one combo-list style per row kind and stores it in unitStyles. The region changes
    ''' only the order of the same units in each list. The cell value itself is set later by
    ''' LoadData, not by the list order. Because it uses Dictionary.Add, it can run only once per
    ''' control instance; a second call with the same keys throws ArgumentException.
    ''' </summary>
    Public Sub InitDatas(firstRegion As GlobalModule.FirstRegionKeys)
        Dim cellStyle As C1.Win.C1FlexGrid.CellStyle

        Select Case firstRegion
            Case GlobalModule.FirstRegionKeys.NorthAmerica
                ' Each style is named after the enum text, and its ComboList holds long display
                ' texts separated by pipes. LoadData writes these same texts into the cells, and
                ' SaveData hands them to UnitSetting.TextToPhysicalUnit.
                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Temperature.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.FahrenHeit) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.Celsius)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Temperature, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Length.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.feet) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.metre)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Length, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Diameter.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.inch) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.mm)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Diameter, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.AirFlow.ToString)
                ' Air flow offers five choices; this branch lists the two cubic-feet units first,
                ' and the other branch lists them last.
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.cfh) &
                    "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.cfm) &
                    "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.m3_h) &
                    "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.m3_min) &
                    "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.l_sec)
                unitStyles.Add(GlobalModule.PhysicalUnitType.AirFlow, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Capacity.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.kBTU_h) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.kW)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Capacity, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Pressure.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.In_WG) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.Pa)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Pressure, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Weight.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.lbs) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.kg)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Weight, cellStyle)

                ' The density style is named by a resource string rather than an enum name, and
                ' its list holds literal unit texts. grid_AfterEdit compares the cell against the
                ' same literal "kg/m³", so the two strings must match exactly.
                cellStyle = Me.grid.Styles.Add(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0045F0045"))
                cellStyle.ComboList = "lbs/feet³|kg/m³"
                unitStyles.Add(LimitDensity, cellStyle)
            ' Every region other than NorthAmerica gets the same units with metric first; for
            ' example, Temperature lists Celsius before FahrenHeit.
            Case Else
                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Temperature.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.Celsius) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.FahrenHeit)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Temperature, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Length.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.metre) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.feet)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Length, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Diameter.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.mm) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.inch)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Diameter, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.AirFlow.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.m3_h) &
                        "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.m3_min) &
                        "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.l_sec) &
                        "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.cfh) &
                        "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.cfm)
                unitStyles.Add(GlobalModule.PhysicalUnitType.AirFlow, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Capacity.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.kW) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.kBTU_h)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Capacity, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Pressure.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.Pa) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.In_WG)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Pressure, cellStyle)

                cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Weight.ToString)
                cellStyle.ComboList = UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.kg) & "|" & UnitSetting.PhysicalUnitLongText(GlobalModule.PhysicalUnit.lbs)
                unitStyles.Add(GlobalModule.PhysicalUnitType.Weight, cellStyle)

                cellStyle = Me.grid.Styles.Add(MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0045F0045"))
                cellStyle.ComboList = "kg/m³|lbs/feet³"
                unitStyles.Add(LimitDensity, cellStyle)
        End Select

        ' The currency and NoEdit styles are the same for all regions, so they are added after the
        ' Select.
        cellStyle = Me.grid.Styles.Add(GlobalModule.PhysicalUnitType.Currency.ToString)
        Dim res As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()
        ' The currency list holds a single-space entry plus three resource strings. In C1FlexGrid,
        ' a ComboList that starts with a pipe also accepts typed text that is not in the list, and
        ' SaveData stores whatever text ends up in the cell.
        cellStyle.ComboList = "| |" & res.GetString("D0015F0057") & "|" & res.GetString("D0015F0058") & "|" & res.GetString("D0015F0059")
        unitStyles.Add(GlobalModule.PhysicalUnitType.Currency, cellStyle)

        ' Decimal cells that take this style look disabled (control-coloured background, dark grey
        ' text, right-aligned), but only grid_BeforEdit stops them being edited.
        cellStyle = Me.grid.Styles.Add(NoEdit)
        cellStyle.BackColor = SystemColors.Control
        cellStyle.ForeColor = Color.DarkGray
        cellStyle.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.RightCenter
        unitStyles.Add(NoEdit, cellStyle)

    End Sub

    ''' <summary>
    ''' Fills the grid from a Document in this fixed order: row 1 temperature, 2 capacity, 3 length,
    ''' 4 diameter, 5 an empty hidden row, 6 weight, 7 air flow, 8 pressure, 9 currency, 10 density.
    ''' Both SaveData overloads and GetTempUnit assume these indexes. Nothing happens when document
    ''' is Nothing. It calls InitDatas, so it can run only once per instance.
    ''' </summary>
    Public Sub LoadData(ByRef document As Document)
        ' Row 1 is written before any Rows.Add, so the grid must already contain it; each later
        ' Rows.Add appends exactly the row that the next iRow points to.
        Dim iRow As Integer = 1
        Dim cellRange As New C1.Win.C1FlexGrid.CellRange
        Dim cellRangeRO As New C1.Win.C1FlexGrid.CellRange

        If Not document Is Nothing Then
            InitDatas(document.AppConfig.FirstRegiron)

            'start temp
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("DO001O0024")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            ' Assigning the style to this one-cell range gives the cell its drop-down. The shown
            ' value is the long text of the stored unit, for example the Celsius long text when
            ' the document holds Celsius.
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Temperature)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Temperature))

            ' The temperature decimal is shown as a fixed 1 in the greyed style. SaveData writes
            ' the cell back, so it stays 1 unless a unit change in grid_AfterEdit replaces it with
            ' a default.
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            cellRangeRO.Data = 1

            ' grid_AfterEdit uses this to decide that a unit change on this row raises
            ' ValueChanging.
            _tempRow = iRow

            iRow += 1
            Me.grid.Rows.Add()
            'end temp

            'capacity
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0024F0018")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Capacity)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Capacity))

            ' Capacity's decimal cell keeps the default style and is one of only three decimal
            ' cells grid_BeforEdit lets the user edit. The value is stored as text here and
            ' converted back in SaveData after an IsNumeric check.
            Me.grid(iRow, Cols.DecimalLength) = document.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Capacity).ToString

            ' _capacityRow, _lengthRow and _currencyRow are the rows whose decimal column stays
            ' editable.
            _capacityRow = iRow

            iRow += 1
            Me.grid.Rows.Add()
            'end capacity

            'start length
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0001F0184")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Length)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Length))
            Me.grid(iRow, Cols.DecimalLength) = document.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Length).ToString

            _lengthRow = iRow

            iRow += 1
            Me.grid.Rows.Add()
            'end length

            'start diameter
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0131")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Diameter)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Diameter))
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            cellRangeRO.Data = 1

            iRow += 1
            Me.grid.Rows.Add()
            ' Row 5 is added and hidden with no content. SaveData skips it by advancing iRow
            ' twice, so removing it means changing both SaveData overloads and GetTempUnit's
            ' assumptions together.
            Me.grid.Rows.Item(iRow).Visible = False
            'end diameter

            'start weight
            iRow += 1
            Me.grid.Rows.Add()
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0134")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Weight)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Weight))
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            cellRangeRO.Data = 3

            iRow += 1
            Me.grid.Rows.Add()
            'end weight

            'start AirFlow
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0137")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.AirFlow)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.AirFlow))
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            ' Air flow shows 0 decimals and is read-only in the same way.
            cellRangeRO.Data = 0

            iRow += 1
            Me.grid.Rows.Add()
            'end AirFlow

            'start pressure
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0140")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Pressure)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Pressure))
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            ' Pressure's decimal comes from the stored UnitDecimalDict instead of a constant, yet
            ' it still gets the read-only style and is not in grid_BeforEdit's editable rows.
            cellRangeRO.Data = document.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Pressure)

            iRow += 1
            Me.grid.Rows.Add()
            'end pressure

            'currency
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("DO001O0026")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Currency)
            ' Currency is kept as free text rather than a PhysicalUnit, so it is written and read
            ' back with no unit lookup.
            Me.grid(iRow, Cols.UnitName) = document.UnitSetting.CurrencyUnitText

            Me.grid(iRow, Cols.DecimalLength) = document.UnitSetting.CurrencyDecimal.ToString

            _currencyRow = iRow

            iRow += 1
            Me.grid.Rows.Add()

            'end currency

            'Density start
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0045F0045")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(LimitDensity)
            Me.grid(iRow, Cols.UnitName) = document.UnitSetting.LimitDensityUnit
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            ' Density decimals follow the unit system: 3 when IsDensityMetric is set, otherwise 4.
            ' grid_AfterEdit applies the same split when the user picks "kg/m³" or the other item.
            If document.UnitSetting.IsDensityMetric Then
                cellRangeRO.Data = 3
            Else
                cellRangeRO.Data = 4
            End If


            ' This is row 10 with the current layout; grid_AfterEdit checks it before its general
            ' unit handling.
            DensityRow = iRow
            'Density end
        End If

    End Sub

    ''' <summary>
    ''' Same layout and steps as the Document overload, but reading from an AppConfig. Any row
    ''' added, removed or moved must change both LoadData overloads, both SaveData overloads and the
    ''' edit handlers together.
    ''' </summary>
    Public Sub LoadData(ByRef appConfig As AppConfig)
        Dim iRow As Integer = 1
        Dim cellRange As New C1.Win.C1FlexGrid.CellRange
        Dim cellRangeRO As New C1.Win.C1FlexGrid.CellRange

        If Not appConfig Is Nothing Then
            ' As in the Document overload, InitDatas runs first so that every unitStyles key used
            ' below exists.
            InitDatas(appConfig.FirstRegiron)

            'start temp
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("DO001O0024")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Temperature)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Temperature))

            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            cellRangeRO.Data = 1

            _tempRow = iRow

            iRow += 1
            Me.grid.Rows.Add()
            'end temp

            'capacity
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0024F0018")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Capacity)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Capacity))

            Me.grid(iRow, Cols.DecimalLength) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Capacity).ToString

            _capacityRow = iRow

            iRow += 1
            Me.grid.Rows.Add()
            'end capacity

            'start length
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0001F0184")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Length)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Length))
            Me.grid(iRow, Cols.DecimalLength) = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Length).ToString

            _lengthRow = iRow

            iRow += 1
            Me.grid.Rows.Add()
            'end length

            'start diameter
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0131")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Diameter)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Diameter))
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            cellRangeRO.Data = 1

            iRow += 1
            Me.grid.Rows.Add()
            ' This is the hidden spacer row 5, matched by the double iRow increment in SaveData.
            Me.grid.Rows.Item(iRow).Visible = False
            'end diameter

            'start weight
            iRow += 1
            Me.grid.Rows.Add()
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0134")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Weight)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Weight))
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            cellRangeRO.Data = 3

            iRow += 1
            Me.grid.Rows.Add()
            'end weight

            'start AirFlow
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0137")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.AirFlow)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.AirFlow))
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            cellRangeRO.Data = 0

            iRow += 1
            Me.grid.Rows.Add()
            'end AirFlow

            'start pressure
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0005F0140")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Pressure)
            Me.grid(iRow, Cols.UnitName) = UnitSetting.PhysicalUnitLongText(appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Pressure))
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            cellRangeRO.Data = appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Pressure)

            iRow += 1
            Me.grid.Rows.Add()
            'end pressure

            'currency
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("DO001O0026")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(GlobalModule.PhysicalUnitType.Currency)
            Me.grid(iRow, Cols.UnitName) = appConfig.UnitSetting.CurrencyUnitText

            Me.grid(iRow, Cols.DecimalLength) = appConfig.UnitSetting.CurrencyDecimal.ToString

            _currencyRow = iRow
            iRow += 1
            Me.grid.Rows.Add()

            'end currency

            'Density start
            Me.grid(iRow, Cols.UnitTitle) = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0045F0045")
            cellRange = Me.grid.GetCellRange(iRow, Cols.UnitName)
            cellRange.Style = unitStyles(LimitDensity)
            Me.grid(iRow, Cols.UnitName) = appConfig.UnitSetting.LimitDensityUnit
            cellRangeRO = Me.grid.GetCellRange(iRow, Cols.DecimalLength)
            cellRangeRO.Style = unitStyles(NoEdit)
            ' Same 3-or-4 decimal rule as the Document overload.
            If appConfig.UnitSetting.IsDensityMetric Then
                cellRangeRO.Data = 3
            Else
                cellRangeRO.Data = 4
            End If

            DensityRow = iRow

            'Density end

        End If
    End Sub

    ''' <summary>
    ''' Runs before any cell edit starts. It saves the cell's current text for grid_AfterEdit. In
    ''' the decimal column, it cancels the edit on every row except capacity, length and currency,
    ''' which is what actually makes the greyed NoEdit cells read-only. It does not block title or
    ''' unit cells.
    ''' </summary>
    Private Sub grid_BeforEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.BeforeEdit
        _gridEditBeforeValue = Me.grid(e.Row, e.Col)
        If e.Col = Cols.DecimalLength Then
            Select Case e.Row
                ' Before LoadData runs, all three fields are 0, so every decimal edit on row 1 or
                ' below is cancelled.
                Case _capacityRow, _lengthRow, _currencyRow
                    'ok
                Case Else
                    e.Cancel = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Acts only on a finished edit in the unit column. The diameter row is skipped; the density
    ''' row gets 3 or 4 decimals from its literal text. Every other row gets the default decimal
    ''' count for the new unit when UnitDecimalDefaultDict has one, and the temperature row also
    ''' raises ValueChanging.
    ''' </summary>
    Private Sub grid_AfterEdit(sender As Object, e As C1.Win.C1FlexGrid.RowColEventArgs) Handles grid.AfterEdit
        If e.Col = Cols.UnitName Then
            ' The diameter row is recognised by its title text, not its row number. Its decimal
            ' cell therefore keeps the 1 set by LoadData whatever unit is picked.
            If Me.grid(e.Row, Cols.UnitTitle) <> MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0005F0131") Then
                If e.Row = DensityRow Then
                    ' Exact text comparison with the literal item from the density style;
                    ' "lbs/feet³" or any other text gives 4.
                    If Me.grid(e.Row, Cols.UnitName) = "kg/m³" Then
                        Me.grid(e.Row, Cols.DecimalLength) = 3.ToString
                    Else
                        Me.grid(e.Row, Cols.DecimalLength) = 4.ToString
                    End If
                Else
                    ' The picked long text is turned back into a PhysicalUnit so it can be looked
                    ' up in the defaults table.
                    Dim targetUnit As GlobalModule.PhysicalUnit = UnitSetting.TextToPhysicalUnit(Me.grid(e.Row, e.Col))
                    Select Case e.Row
                        ' A Select with only Case Else runs for every row that reaches it. When
                        ' the unit is not a key of UnitDecimalDefaultDict, the decimal cell keeps
                        ' its value; for example, switching weight to a unit whose default is 2
                        ' would replace LoadData's 3 with "2".
                        Case Else
                            If UnitSetting.UnitDecimalDefaultDict.ContainsKey(targetUnit) Then
                                Me.grid(e.Row, Cols.DecimalLength) = UnitSetting.UnitDecimalDefaultDict(targetUnit).ToString
                            End If
                    End Select
                    ' Only the temperature row raises ValueChanging, and it does so after the
                    ' decimal cell above has already been updated.
                    If e.Row = _tempRow Then
                        Dim args As New UnitSettiongControl.ValueChangingEventArgs()
                        args.UnitType = GlobalModule.PhysicalUnitType.Temperature
                        ' The old unit comes from the text saved in grid_BeforEdit, because the
                        ' cell already holds the new text at this point.
                        args.OldUnit = UnitSetting.TextToPhysicalUnit(_gridEditBeforeValue)
                        args.NewUnit = UnitSetting.TextToPhysicalUnit(Me.grid(e.Row, Cols.UnitName))

                        RaiseEvent ValueChanging(Me, args)
                        ' When a handler vetoes the change, the unit cell is rewritten from
                        ' OldUnit and e.Cancel is set; the decimal cell keeps whatever value was
                        ' written above.
                        If args.IsCancel Then
                            e.Cancel = True
                            Me.grid(e.Row, Cols.UnitName) = UnitSetting.PhysicalUnitText(args.OldUnit)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Event data for ValueChanging. grid_AfterEdit fills the unit type and the old and new units,
    ''' then reads IsCancel after the event returns; this works because handlers receive this same
    ''' object.
    ''' </summary>
    Public Class ValueChangingEventArgs
        Public IsCancel As Boolean
        Public UnitType As GlobalModule.PhysicalUnitType
        Public OldUnit As GlobalModule.PhysicalUnit
        Public NewUnit As GlobalModule.PhysicalUnit
        Public OldDecimal As Integer
        Public NewDecimal As Integer
    End Class
    ''' <summary>
    ''' Returns the temperature unit as the numeric value of its PhysicalUnit, converted to a
    ''' String; for example, an enum value of 2 comes back as "2". When the text maps to NONE, it
    ''' returns "101". It reads row 1 directly, so it relies on LoadData's layout.
    ''' </summary>
    Public Function GetTempUnit() As String
        Dim rs As String
        If UnitSetting.TextToPhysicalUnit(Me.grid(1, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            rs = CInt(UnitSetting.TextToPhysicalUnit(Me.grid(1, Cols.UnitName)))
        Else
            rs = 101
        End If
        Return rs
    End Function
    ''' <summary>
    ''' Writes the grid back into document.UnitSetting by fixed row index, mirroring LoadData. A
    ''' unit is stored only when its text maps to something other than PhysicalUnit.NONE, so
    ''' unrecognised text leaves the previous unit in place. A decimal count is stored only when the
    ''' cell passes IsNumeric, and is then converted implicitly from the cell object.
    ''' </summary>
    Public Sub SaveData(ByRef document As Document)
        Dim iRow As Integer = 1

        'temp 
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Temperature) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        ' The temperature decimal is saved from the cell, normally the fixed 1 that LoadData
        ' showed.
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            document.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Temperature) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'capacity
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Capacity) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            document.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Capacity) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'length 
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Length) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            document.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Length) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'diameter 
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Diameter) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If

        ' Two increments skip hidden row 5 and land on weight at row 6.
        iRow += 1
        iRow += 1


        'Weight
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Weight) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            document.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Weight) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'Air Flow
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.AirFlow) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            document.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.AirFlow) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'Pressure
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            document.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Pressure) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            document.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Pressure) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'currency
        document.UnitSetting.CurrencyUnitText = CStr(Me.grid(iRow, Cols.UnitName))
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            document.UnitSetting.CurrencyDecimal = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'Density
        document.UnitSetting.LimitDensityUnit = CStr(Me.grid(iRow, Cols.UnitName))

    End Sub
    ''' <summary>
    ''' AppConfig counterpart of the Document overload, with identical row indexes and the same NONE
    ''' and IsNumeric guards.
    ''' </summary>
    Public Sub SaveData(ByRef appConfig As AppConfig)
        Dim iRow As Integer = 1

        'temp 
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Temperature) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Temperature) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'capacity
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Capacity) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Capacity) = Me.grid(iRow, Cols.DecimalLength)
        End If


        iRow += 1
        'length
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Length) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Length) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'diameter 
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Diameter) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If

        ' Skips hidden row 5, as in the Document overload.
        iRow += 1
        iRow += 1


        'Weight
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Weight) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Weight) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'Air Flow
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.AirFlow) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.AirFlow) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'Pressure
        If UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName)) <> GlobalModule.PhysicalUnit.NONE Then
            appConfig.UnitSetting.UnitSettingDict(GlobalModule.PhysicalUnitType.Pressure) = UnitSetting.TextToPhysicalUnit(Me.grid(iRow, Cols.UnitName))
        End If
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            appConfig.UnitSetting.UnitDecimalDict(GlobalModule.PhysicalUnitType.Pressure) = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'currency
        appConfig.UnitSetting.CurrencyUnitText = CStr(Me.grid(iRow, Cols.UnitName))
        If IsNumeric(Me.grid(iRow, Cols.DecimalLength)) Then
            appConfig.UnitSetting.CurrencyDecimal = Me.grid(iRow, Cols.DecimalLength)
        End If

        iRow += 1
        'Density
        appConfig.UnitSetting.LimitDensityUnit = CStr(Me.grid(iRow, Cols.UnitName))

    End Sub


End Class
