' Builds a one-page seasonal power consumption report for a single tubing system. UpdateSheet
' first checks that the system is valid and that it appears in the document's DataSPC key list. It
' then stores the DataSPC and the system key in fields, which setSheetTitle and the two run-time
' painters read, so those calls must come after the fields are set. Next it writes the header
' values, runs CalSPC, reads the shared ResultSPC, and writes truncated annual power and cost
' totals. GetPageCnt repeats the system checks and reports either one page or none.
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.DataSPC
Public Class ReportSheetOf_23
    Inherits ReportSheet
    ''' <summary>
    ''' Keys for the label cells. Each value is passed straight to SetValue, so it must stay equal
    ''' to the key the sheet uses for that cell.
    ''' </summary>
    Private Enum TitleCkey As Integer
        Title001 = 1
        Title011 = 11
        Title012 = 12
        Title013 = 13
        Title014 = 14
        Title021 = 21
        Title022 = 22
        Title023 = 23
        Title024 = 24
        Title025 = 25
        Title026 = 26
        Title027 = 27
        Title028 = 28
        Title029 = 29
        Title030 = 30
        Title041 = 41
        Title042 = 42
        Title043 = 43
        Title044 = 44
        Title045 = 45
        Title046 = 46
        Title047 = 47
        Title048 = 48
        Title051 = 51
        Title052 = 52
        Title053 = 53
        Title054 = 54
        Title055 = 55
        Title056 = 56
        Title057 = 57
        Title058 = 58
        Title061 = 61
        Title062 = 62
        Title063 = 63
        Title064 = 64
        Title065 = 65
        Title066 = 66
        Title067 = 67
        Title068 = 68
        Title071 = 71
        Title10001 = 10001
    End Enum
    ''' <summary>
    ''' Keys for the value cells. Members without an explicit value count up from the last assigned
    ''' one, so the blocks are 1001–1011, 1101–1124, 1201–1224, 1301–1307 and 1401–1403. Inserting a
    ''' member in the middle would shift every key after it within that block.
    ''' </summary>
    Private Enum Ckey As Integer
        CreateDate = 1001
        ProjectName
        SystemName
        Country
        City
        TdCool
        TdHeat
        CoolingThermoOff
        HeatingThermoOff
        Cooling1
        Heating1
        Heating2
        CoolingZero = 1101
        CoolingOne
        CoolingTwo
        CoolingThree
        CoolingFour
        CoolingFive
        CoolingSix
        CoolingSeven
        CoolingEight
        CoolingNine
        CoolingTen
        CoolingEleven
        CoolingTwelve
        CoolingThirteen
        CoolingFourteen
        CoolingFifteen
        CoolingSixteen
        CoolingSeventeen
        CoolingEighteen
        CoolingNineteen
        CoolingTwenty
        CoolingTwentyOne
        CoolingTwentyTwo
        CoolingTwentyThree
        HeatingZero = 1201
        HeatingOne
        HeatingTwo
        HeatingThree
        HeatingFour
        HeatingFive
        HeatingSix
        HeatingSeven
        HeatingEight
        HeatingNine
        HeatingTen
        HeatingEleven
        HeatingTwelve
        HeatingThirteen
        HeatingFourteen
        HeatingFifteen
        HeatingSixteen
        HeatingSeventeen
        HeatingEighteen
        HeatingNineteen
        HeatingTwenty
        HeatingTwentyOne
        HeatingTwentyTwo
        HeatingTwentyThree
        ModelName = 1301
        CoolingElectricity
        CoolingCost
        HeatingElectricity
        HeatingCost
        TotalElectricity
        TotalCost
        Cost1 = 1401
        Cost2
        Cost3
    End Enum
    ''' <summary>
    ''' Set by UpdateSheet before any helper runs. setSheetTitle and both SetOperationHours methods
    ''' read it without a null check.
    ''' </summary>
    Private _dataSPC As DataSPC = Nothing
    ''' <summary>
    ''' Created anew on each UpdateSheet call for the current system.
    ''' </summary>
    Private _calSPC As CalSPC = Nothing
    ''' <summary>
    ''' Points at the document's shared result object after the calculation, and feeds
    ''' GetResultAnuualPower and GetResultCost.
    ''' </summary>
    Private _resultSPC As ResultSPC = Nothing
    ''' <summary>
    ''' Key of the current tubing system in the DataSPC per-system dictionaries. It is assigned
    ''' before the membership test, so it holds the key even when UpdateSheet returns early.
    ''' </summary>
    Private _systemKey As Integer = 0
    ''' <summary>
    ''' Last row of the page. It is used by InitializeSheet and as the end of the row-height loop.
    ''' </summary>
    Private Const _pageRowCnt As Integer = 62
    ''' <summary>
    ''' Head row count. It is passed to InitializeSheet, and that row's height is the one copied to
    ''' the body rows.
    ''' </summary>
    Private Const _headRowCnt As Integer = 5

    ''' <summary>
    ''' Names come from the trimmed system name and one localized string. The sheet name joins them
    ''' with "_", while SubIndexName joins them with a space.
    ''' </summary>
    Public Sub New(ByVal document As VALVIRIO.SystemDrawing.Model.Document, ByVal ts As VALVIRIO.SystemDrawing.Model.TubingSystem, ByVal pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)
        Me._tsList.Add(ts)
        Me.BaseSheetName = Me.GetSheetName(23)
        Me.InsertAfterSheetName = Me.GetSheetName(14)
        Me.IndexName = Me.TubingSystem.SystemName.Trim
        Me.SubIndexName = Me.TubingSystem.SystemName.Trim & " " & GetString("D0066F0000").Trim
        Me._sheetName = Me.TubingSystem.SystemName.Trim & "_" & GetString("D0066F0000").Trim
    End Sub


    ''' <summary>
    ''' Returns False, leaving the sheet unfilled, when the system check fails, the key list is
    ''' Nothing or empty, or this system's key is not in it. It returns True only after every cell
    ''' has been written.
    ''' </summary>
    Public Overrides Function UpdateSheet(ByVal sheet As Belnedex.ExBook.EC.ExSheet) As Boolean
        Dim setted As Boolean = False

        ' Set before checkTS runs.
        Me.Mode = Modes.Output

        'チェック時エラーがあれば更新処理を打ち切る
        If Me.checkTS(Me.TubingSystem, False) = False Then
            Return setted
        End If

        ' Cached in the field, because setSheetTitle reads it through Me._dataSPC.
        Me._dataSPC = Me._document.SeasonalPowerConsumption.DataSPC
        Dim systemKeyList As List(Of Integer) = Me._dataSPC.SystemKeyList
        If systemKeyList Is Nothing OrElse systemKeyList.Count = 0 Then
            Return setted
        End If
        Me._systemKey = Me.TubingSystem.Key
        If Not systemKeyList.Contains(Me.TubingSystem.Key) Then
            Return setted
        End If

        '代表室外機取得
        Me.TubingSystem.GetTypicalFixedOutdoorUnit()

        Me.setSheetTitle(sheet)
        ' The title labels are written before the sheet is initialized with the page and head row
        ' counts.
        Me.InitializeSheet(sheet, _pageRowCnt, _headRowCnt, False)

        ' The short date form follows the current culture.
        sheet.SetValue(Ckey.CreateDate, Date.Now.ToShortDateString)
        sheet.SetValue(Ckey.ProjectName, Me._document.Properties.SubjectName.Trim)

        sheet.SetValue(Ckey.SystemName, Me.TubingSystem.SystemName)
        ' CountryList, CityList and the later per-system lookups are indexed by the system key.
        ' That key was confirmed to be in SystemKeyList just above.
        sheet.SetValue(Ckey.Country, Me._dataSPC.CountryList(Me._systemKey))
        sheet.SetValue(Ckey.City, Me._dataSPC.CityList(Me._systemKey))
        sheet.SetValue(Ckey.TdCool, Me.TubingSystem.OuterDesignCondition.DB.Cooling)
        sheet.SetValue(Ckey.TdHeat, Me.TubingSystem.OuterDesignCondition.WB.Heating)
        sheet.SetValue(Ckey.CoolingThermoOff, Me._dataSPC.CoolingThermoOffValues(Me._systemKey))
        sheet.SetValue(Ckey.HeatingThermoOff, Me._dataSPC.HeatingThermoOffValues(Me._systemKey))
        ' The title labels in setSheetTitle switch on the same flag. When a second cooling period
        ' is used, the three period cells hold cooling, second cooling and first heating, in that
        ' order. The labels and the values must change together.
        If Me._dataSPC.UseSecondCoolingPeriod(Me._systemKey) = False Then
            '追加冷房期間が使用されていない場合
            sheet.SetValue(Ckey.Cooling1, Me.CreatePeriodText(Me._dataSPC.CoolingPeriod(Me._systemKey)))
            sheet.SetValue(Ckey.Heating1, Me.CreatePeriodText(Me._dataSPC.FirstHeatingPeriod(Me._systemKey)))
            sheet.SetValue(Ckey.Heating2, Me.CreatePeriodText(Me._dataSPC.SecondHeatingPeriod(Me._systemKey)))
        Else
            '追加冷房期間が使用されている場合
            sheet.SetValue(Ckey.Cooling1, Me.CreatePeriodText(Me._dataSPC.CoolingPeriod(Me._systemKey)))
            sheet.SetValue(Ckey.Heating1, Me.CreatePeriodText(Me._dataSPC.SecondCoolingPeriod(Me._systemKey)))
            sheet.SetValue(Ckey.Heating2, Me.CreatePeriodText(Me._dataSPC.FirstHeatingPeriod(Me._systemKey)))
        End If
        '運転時間設定（冷房）
        Me.SetOperationHoursCooling(sheet)
        '運転時間設定（暖房）
        Me.SetOperationHoursHeating(sheet)


        ' Stays 0 unless CalEnergyCostTrend runs, so the power calculation alone never produces a
        ' validation error here.
        Dim validationErrorType As CalSPC.ErrorType = 0
        '計算実行
        Me._calSPC = New CalSPC(Me._document.SeasonalPowerConsumption, True, Me.TubingSystem)
        ' Clears the shared result object before calculating. Otherwise figures left by an earlier
        ' system could be summed into this report.
        Me._document.SeasonalPowerConsumption.ResultSPC.ClearResult()
        Me._calSPC.CalPowerConsumptionTrend()

        Dim isNotCalCost = False
        ' A system with no electricity expense entry still gets power figures, but its cost cells
        ' are written as 0.
        If Me._document.SeasonalPowerConsumption.ElectricityExpenseData.ContainsKey(Me._systemKey) Then
            validationErrorType = Me._calSPC.CalEnergyCostTrend()
        Else
            isNotCalCost = True
        End If

        '結果取得
        Me._resultSPC = Me._document.SeasonalPowerConsumption.ResultSPC

        ' A nonzero validation error from the cost calculation zeroes the power cells as well as
        ' the cost cells.
        If validationErrorType <> 0 Then
            sheet.SetValue(Ckey.ModelName, 0D)
            sheet.SetValue(Ckey.CoolingElectricity, 0D)
            sheet.SetValue(Ckey.HeatingElectricity, 0D)
            sheet.SetValue(Ckey.TotalElectricity, 0D)
        Else
            Dim resultMonthlyPowerConsumption = Me.GetResultAnuualPower()
            Dim getModelName As String = String.Empty
            getModelName = Me.TubingSystem.GetTypicalFixedOutdoorUnit().ModelName(Me.TubingSystem.AntiCorrosion)
            sheet.SetValue(Ckey.ModelName, getModelName)

            ' Energy is shown with two truncated decimals. For example, 1234.567 is shown as
            ' "1234.56".
            Dim elecDecimalNumber = 2
            sheet.SetValue(Ckey.CoolingElectricity, Me.ToOutputString(resultMonthlyPowerConsumption.Cooling, elecDecimalNumber))
            sheet.SetValue(Ckey.HeatingElectricity, Me.ToOutputString(resultMonthlyPowerConsumption.Heating, elecDecimalNumber))
            ' The total is summed before truncating. So cooling 1.005 and heating 1.005 display as
            ' "1.00" and "1.00", but the total displays as "2.01".
            sheet.SetValue(Ckey.TotalElectricity, Me.ToOutputString(resultMonthlyPowerConsumption.Cooling + resultMonthlyPowerConsumption.Heating, elecDecimalNumber))
        End If

        If isNotCalCost OrElse validationErrorType <> 0 Then
            sheet.SetValue(Ckey.CoolingCost, 0D)
            sheet.SetValue(Ckey.HeatingCost, 0D)
            sheet.SetValue(Ckey.TotalCost, 0D)
        Else
            Dim resultMonthlyEnergyCoast = Me.GetResultCost()

            ' Cost decimals follow the document's currency setting, not a fixed count.
            Dim electricityCostDecimal As Integer = Me._document.UnitSetting.CurrencyDecimal
            sheet.SetValue(Ckey.CoolingCost, Me.ToOutputString(resultMonthlyEnergyCoast.Cooling, electricityCostDecimal))
            sheet.SetValue(Ckey.HeatingCost, Me.ToOutputString(resultMonthlyEnergyCoast.Heating, electricityCostDecimal))
            sheet.SetValue(Ckey.TotalCost, Me.ToOutputString(resultMonthlyEnergyCoast.Cooling + resultMonthlyEnergyCoast.Heating, electricityCostDecimal))
        End If

        '電気代の通貨単位
        Dim costBracketedText As String = Me.TubingSystem.Document.UnitSetting.CurrencyUnitBracketedText("(", ")")
        ' All three cost headings get the same localized text plus the currency unit in
        ' parentheses.
        sheet.SetValue(Ckey.Cost1, Me.GetString("D0099F0022") & costBracketedText)
        sheet.SetValue(Ckey.Cost2, Me.GetString("D0099F0022") & costBracketedText)
        sheet.SetValue(Ckey.Cost3, Me.GetString("D0099F0022") & costBracketedText)

        ' Copies the height of row _headRowCnt to every row from 5 through _pageRowCnt so the body
        ' rows match. The loop start is the literal 5, so changing _headRowCnt alone does not move
        ' it.
        Dim rowHeight As Double = sheet.XlBook.Pos(0, _headRowCnt).RowHeight
        For row As Integer = 5 To _pageRowCnt
            sheet.XlBook.Pos(0, row).RowHeight = rowHeight
        Next

        '終了
        setted = True
        Return setted
    End Function

    ''' <summary>
    ''' 運転時間設定（冷房）
    ''' </summary>
    Private Sub SetOperationHoursCooling(ByRef sheet As Belnedex.ExBook.EC.ExSheet)
        ' The dictionary must hold an entry for each of the seven Weekly values 0 to 6. A missing
        ' day throws KeyNotFoundException from the lookup below.
        Dim coolingRunTimes As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime) = _dataSPC.CoolingRunTimes(Me._systemKey)
        ' Each day index is passed as the second argument to Cell, so every hour key gets one cell
        ' per day.
        For index As Integer = 0 To 6
            Dim setTime As DataSPC.SetTime = coolingRunTimes(CType(index, DataSPC.Weekly))
            ' Only hours that are switched on are painted blue. Hours that are off keep whatever
            ' color the sheet already had.
            If setTime.Zero Then
                sheet.Cell(Ckey.CoolingZero, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.One Then
                sheet.Cell(Ckey.CoolingOne, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Two Then
                sheet.Cell(Ckey.CoolingTwo, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Three Then
                sheet.Cell(Ckey.CoolingThree, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Four Then
                sheet.Cell(Ckey.CoolingFour, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Five Then
                sheet.Cell(Ckey.CoolingFive, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Six Then
                sheet.Cell(Ckey.CoolingSix, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Seven Then
                sheet.Cell(Ckey.CoolingSeven, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Eight Then
                sheet.Cell(Ckey.CoolingEight, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Nine Then
                sheet.Cell(Ckey.CoolingNine, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Ten Then
                sheet.Cell(Ckey.CoolingTen, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Eleven Then
                sheet.Cell(Ckey.CoolingEleven, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Twelve Then
                sheet.Cell(Ckey.CoolingTwelve, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Thirteen Then
                sheet.Cell(Ckey.CoolingThirteen, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Fourteen Then
                sheet.Cell(Ckey.CoolingFourteen, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Fifteen Then
                sheet.Cell(Ckey.CoolingFifteen, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Sixteen Then
                sheet.Cell(Ckey.CoolingSixteen, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Seventeen Then
                sheet.Cell(Ckey.CoolingSeventeen, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Eighteen Then
                sheet.Cell(Ckey.CoolingEighteen, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Nineteen Then
                sheet.Cell(Ckey.CoolingNineteen, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.Twenty Then
                sheet.Cell(Ckey.CoolingTwenty, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.TwentyOne Then
                sheet.Cell(Ckey.CoolingTwentyOne, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.TwentyTwo Then
                sheet.Cell(Ckey.CoolingTwentyTwo, index, 0).Attr.BackColor = Color.Blue
            End If
            If setTime.TwentyThree Then
                sheet.Cell(Ckey.CoolingTwentyThree, index, 0).Attr.BackColor = Color.Blue
            End If
        Next
    End Sub

    ''' <summary>
    ''' 運転時間設定（暖房）
    ''' </summary>
    Private Sub SetOperationHoursHeating(ByRef sheet As Belnedex.ExBook.EC.ExSheet)
        ' Same layout as the cooling grid, using the heating run times, the 1201–1224 keys and red
        ' instead of blue.
        Dim heatingRunTimes As Dictionary(Of DataSPC.Weekly, DataSPC.SetTime) = _dataSPC.HeatingRunTimes(Me._systemKey)
        For index As Integer = 0 To 6
            Dim setTime As DataSPC.SetTime = heatingRunTimes(CType(index, DataSPC.Weekly))
            ' Hours that are off are left unpainted, as in the cooling grid.
            If setTime.Zero Then
                sheet.Cell(Ckey.HeatingZero, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.One Then
                sheet.Cell(Ckey.HeatingOne, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Two Then
                sheet.Cell(Ckey.HeatingTwo, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Three Then
                sheet.Cell(Ckey.HeatingThree, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Four Then
                sheet.Cell(Ckey.HeatingFour, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Five Then
                sheet.Cell(Ckey.HeatingFive, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Six Then
                sheet.Cell(Ckey.HeatingSix, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Seven Then
                sheet.Cell(Ckey.HeatingSeven, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Eight Then
                sheet.Cell(Ckey.HeatingEight, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Nine Then
                sheet.Cell(Ckey.HeatingNine, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Ten Then
                sheet.Cell(Ckey.HeatingTen, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Eleven Then
                sheet.Cell(Ckey.HeatingEleven, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Twelve Then
                sheet.Cell(Ckey.HeatingTwelve, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Thirteen Then
                sheet.Cell(Ckey.HeatingThirteen, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Fourteen Then
                sheet.Cell(Ckey.HeatingFourteen, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Fifteen Then
                sheet.Cell(Ckey.HeatingFifteen, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Sixteen Then
                sheet.Cell(Ckey.HeatingSixteen, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Seventeen Then
                sheet.Cell(Ckey.HeatingSeventeen, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Eighteen Then
                sheet.Cell(Ckey.HeatingEighteen, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Nineteen Then
                sheet.Cell(Ckey.HeatingNineteen, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.Twenty Then
                sheet.Cell(Ckey.HeatingTwenty, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.TwentyOne Then
                sheet.Cell(Ckey.HeatingTwentyOne, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.TwentyTwo Then
                sheet.Cell(Ckey.HeatingTwentyTwo, index, 0).Attr.BackColor = Color.Red
            End If
            If setTime.TwentyThree Then
                sheet.Cell(Ckey.HeatingTwentyThree, index, 0).Attr.BackColor = Color.Red
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads _dataSPC and _systemKey, so it must run after UpdateSheet assigns them.
    ''' </summary>
    Private Sub setSheetTitle(ByVal exSheet As Belnedex.ExBook.EC.ExSheet)

        exSheet.SetValue(TitleCkey.Title001, Me.GetString("D0066F0000"))

        exSheet.SetValue(TitleCkey.Title011, Me.GetString("D0099F0000"))
        exSheet.SetValue(TitleCkey.Title012, Me.GetString("D0099F0001"))
        exSheet.SetValue(TitleCkey.Title013, Me.GetString("D0013F0051"))
        exSheet.SetValue(TitleCkey.Title014, Me.GetString("D0004F0024"))
        exSheet.SetValue(TitleCkey.Title021, Me.GetString("D0099F0002"))
        exSheet.SetValue(TitleCkey.Title022, Me.GetString("D0025F0013"))
        exSheet.SetValue(TitleCkey.Title023, Me.GetString("D0066F0003"))
        exSheet.SetValue(TitleCkey.Title024, Me.GetString("D0099F0003"))
        exSheet.SetValue(TitleCkey.Title025, Me.GetString("D0099F0004"))
        exSheet.SetValue(TitleCkey.Title026, Me.GetString("D0099F0005"))

        exSheet.SetValue(TitleCkey.Title027, Me.GetString("D0099F0006"))
        ' Keeps the period labels aligned with the values UpdateSheet writes. With a second
        ' cooling period, Title029 gets a different string and Title030 takes the string that
        ' Title029 would otherwise get.
        If Me._dataSPC.UseSecondCoolingPeriod(Me._systemKey) = False Then
            '追加冷房期間が使用されていない場合
            exSheet.SetValue(TitleCkey.Title028, Me.GetString("D0099F0007"))
            exSheet.SetValue(TitleCkey.Title029, Me.GetString("D0099F0008"))
            exSheet.SetValue(TitleCkey.Title030, Me.GetString("D0099F0009"))
        Else
            '追加冷房期間が使用されている場合
            exSheet.SetValue(TitleCkey.Title028, Me.GetString("D0099F0007"))
            exSheet.SetValue(TitleCkey.Title029, Me.GetString("D0099F0023"))
            exSheet.SetValue(TitleCkey.Title030, Me.GetString("D0099F0008"))
        End If

        exSheet.SetValue(TitleCkey.Title041, Me.GetString("D0099F0010"))
        exSheet.SetValue(TitleCkey.Title042, Me.GetString("D0099F0011"))
        exSheet.SetValue(TitleCkey.Title043, Me.GetString("D0099F0012"))
        exSheet.SetValue(TitleCkey.Title044, Me.GetString("D0099F0013"))
        exSheet.SetValue(TitleCkey.Title045, Me.GetString("D0099F0014"))
        exSheet.SetValue(TitleCkey.Title046, Me.GetString("D0099F0015"))
        exSheet.SetValue(TitleCkey.Title047, Me.GetString("D0099F0016"))
        exSheet.SetValue(TitleCkey.Title048, Me.GetString("D0099F0017"))

        ' The labels from Title052 through Title058 reuse the same strings as Title042 through
        ' Title048.
        exSheet.SetValue(TitleCkey.Title051, Me.GetString("D0099F0018"))
        exSheet.SetValue(TitleCkey.Title052, Me.GetString("D0099F0011"))
        exSheet.SetValue(TitleCkey.Title053, Me.GetString("D0099F0012"))
        exSheet.SetValue(TitleCkey.Title054, Me.GetString("D0099F0013"))
        exSheet.SetValue(TitleCkey.Title055, Me.GetString("D0099F0014"))
        exSheet.SetValue(TitleCkey.Title056, Me.GetString("D0099F0015"))
        exSheet.SetValue(TitleCkey.Title057, Me.GetString("D0099F0016"))
        exSheet.SetValue(TitleCkey.Title058, Me.GetString("D0099F0017"))

        exSheet.SetValue(TitleCkey.Title061, Me.GetString("D0099F0019"))
        exSheet.SetValue(TitleCkey.Title062, Me.GetString("D0097F0002"))

        exSheet.SetValue(TitleCkey.Title063, Me.GetString("D0024F0007"))
        exSheet.SetValue(TitleCkey.Title064, Me.GetString("D0024F0008"))
        exSheet.SetValue(TitleCkey.Title065, Me.GetString("D0088F0000"))

        ' All three of these labels use the same string.
        exSheet.SetValue(TitleCkey.Title066, Me.GetString("D0099F0020"))
        exSheet.SetValue(TitleCkey.Title067, Me.GetString("D0099F0020"))
        exSheet.SetValue(TitleCkey.Title068, Me.GetString("D0099F0020"))

        exSheet.SetValue(TitleCkey.Title071, Me.GetString("D0099F0021"))

        ' Title10001 is written only in simple mode with Excel output. Otherwise that cell is not
        ' touched here.
        If RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = OutputMode.Excel Then
            '簡易装置の場合
            exSheet.SetValue(TitleCkey.Title10001, Me.GetString("D0059F0022"))
        End If
    End Sub

    ''' <summary>
    ''' Produces day-month text with no zero padding and no year. For example, a period from 1 June
    ''' to 30 September gives "1-6 to 30-9".
    ''' </summary>
    Private Function CreatePeriodText(ByVal targetPeriod As Period) As String
        Dim buf As New System.Text.StringBuilder
        Dim fromMonth As String = targetPeriod.StartDate.Month.ToString()
        Dim fromDay As String = targetPeriod.StartDate.Day.ToString()

        Dim toMonth As String = targetPeriod.EndDate.Month.ToString()
        Dim toDay As String = targetPeriod.EndDate.Day.ToString()

        buf.Append(fromDay)
        buf.Append("-")
        buf.Append(fromMonth)
        buf.Append(" to ")
        buf.Append(toDay)
        buf.Append("-")
        buf.Append(toMonth)

        Return buf.ToString()
    End Function

    ''' <summary>
    ''' 結果（エネルギー使用量[kWh]）
    ''' </summary>
    Private Function GetResultAnuualPower() As ResultSPC.AnnualData
        ' Sums months 1 through 12 into a newly constructed AnnualData. A missing month key throws
        ' instead of being skipped.
        Dim ret As New ResultSPC.AnnualData()
        Dim monthlyPowerConsumption As Dictionary(Of Integer, ResultSPC.AnnualData) = _resultSPC.MonthlyPowerConsumption
        For monthIndex = 1 To 12
            ret.Heating += monthlyPowerConsumption(monthIndex).Heating
            ret.Cooling += monthlyPowerConsumption(monthIndex).Cooling
        Next
        Return ret
    End Function

    ''' <summary>
    ''' 結果（電気代）
    ''' </summary>
    Private Function GetResultCost() As ResultSPC.AnnualData
        ' Same twelve-month sum as GetResultAnuualPower, but over the monthly energy cost.
        Dim ret As New ResultSPC.AnnualData()
        Dim monthlyEnergyCost As Dictionary(Of Integer, ResultSPC.AnnualData) = _resultSPC.MonthlyEnergyCost
        For monthIndex = 1 To 12
            ret.Heating += monthlyEnergyCost(monthIndex).Heating
            ret.Cooling += monthlyEnergyCost(monthIndex).Cooling
        Next
        Return ret
    End Function
    ''' <summary>
    ''' 表示する値を +- 0に向かって切り捨てする
    ''' </summary>
    ''' <param name="dValue">丸め対象の数値</param>
    ''' <param name="iDigits">小数点以下の有効桁数</param>
    ''' <returns>切り捨てされた値</returns>
    Private Function ToRoundDown(ByVal dValue As Decimal, ByVal iDigits As Integer) As Decimal
        ' The coefficient is 10 raised to the digit count. For example, 2 digits gives 100.
        Dim dCoef As Decimal = CDec(System.Math.Pow(10, iDigits))

        ' Positive values use Floor and others use Ceiling, so both signs truncate toward zero.
        ' For example, 3.456 becomes 345.6, then 345, then 3.45, and -3.456 becomes -345.6, then
        ' -345, then -3.45.
        If dValue > 0 Then
            Return System.Math.Floor(dValue * dCoef) / dCoef
        Else
            Return System.Math.Ceiling(dValue * dCoef) / dCoef
        End If
    End Function
    ''' <summary>
    ''' 切り捨てし、書式に反映する関数
    ''' </summary>
    ''' <param name="decimalValue">式の結果を含む変数</param>
    ''' <param name="decimalCount">表示する小数点以下の数</param>
    ''' <returns>結果</returns>
    Private Function ToOutputString(ByVal decimalValue As Decimal, ByVal decimalCount As Integer) As String
        ' The value is truncated as a Decimal. The format pads with zeros, so 5
        ' with 2 decimals becomes "5.00", and 0 decimals gives a whole number.
        Dim value As Decimal = ToRoundDown(decimalValue, decimalCount)
        Dim formatString As String = "0"
        If decimalCount > 0 Then
            formatString = "0." & New String("0"c, decimalCount)
        End If
        ' The decimal separator comes from the current culture.
        Return value.ToString(formatString)
    End Function


    ''' <summary>
    ''' Uses the same system checks as UpdateSheet. PrePageCnt is -1 when nothing will be output,
    ''' and otherwise this sheet is always exactly one page.
    ''' </summary>
    Public Overrides Function GetPageCnt(ByVal exSheet As Belnedex.ExBook.EC.ExSheet, Optional ByVal isReacquire As Boolean = False) As Integer
        '※エラーチェックは印刷時にも行われるので、ここではエラーチェックは行わない

        '対象の機器が無い場合
        If Me.checkTS(Me.TubingSystem, False) = False Then
            Me.PrePageCnt = -1
            Return 0
        End If

        Dim systemKeyList As List(Of Integer) = Me._document.SeasonalPowerConsumption.DataSPC.SystemKeyList
        ' An empty list fails the Contains test, so it gives the same result as the empty-list
        ' check in UpdateSheet.
        If systemKeyList Is Nothing OrElse systemKeyList.Contains(Me.TubingSystem.Key) = False Then
            Me.PrePageCnt = -1
            Return 0
        End If

        Me.PrePageCnt = 1

        Return Me.PrePageCnt
    End Function

End Class
