' Builds a report sheet of seasonal power consumption charts for one tubing system, placing up to
' ten chart images in fixed slots. GetPageCnt must run before UpdateSheet. It counts the enabled
' chart flags into _graphCount and sets PrePageCnt, and UpdateSheet returns False while that count
' is zero. UpdateSheet then writes the titles and system name and has a GraphDialog_2 render each
' enabled chart into a bitmap held on the document's SeasonalPowerConsumption. It passes each
' bitmap with a running slot number to SetChartImage, which maps slots 1 to 6 onto the first page
' and slots 7 to 10 onto a second page.
Imports VALVIRIO.SystemDrawing.Model

Public Class ReportSheetOf_24
    Inherits ReportSheet

#Region "Definition"
    ''' <summary>
    ''' Cell keys in the template sheet. Each ChartN Start and End pair bounds one image area, which
    ''' gives six slots per page. SetChartImage reuses the same six slots on the second page by
    ''' adding a row offset.
    ''' </summary>
    Private Enum Ckey As Integer
        SystemName = 1001
        Chart1Start = 1002
        Chart2Start = 1003
        Chart3Start = 1004
        Chart4Start = 1005
        Chart5Start = 1006
        Chart6Start = 1007
        Chart1End = 1102
        Chart2End = 1103
        Chart3End = 1104
        Chart4End = 1105
        Chart5End = 1106
        Chart6End = 1107
    End Enum

    ''' <summary>
    ''' Setting of title key  
    ''' </summary>
    Private Enum TitleCkey As Integer
        Title001 = 1
        Title002 = 11
        Title10001 = 10001
    End Enum

    ''' <summary>Page row count</summary>
    Private Const _pageRowCnt As Integer = 62

    ''' <summary>Head row count</summary>
    Private Const _headRowCnt As Integer = 5
#End Region

#Region "Property"
    ''' <summary>
    ''' Each flag enables one chart. GetPageCnt counts the flags through these properties, while
    ''' UpdateSheet reads their auto-property backing fields, so set the flags before GetPageCnt
    ''' runs and leave them unchanged until UpdateSheet has run.
    ''' </summary>
    Public Property IsShowAverageDailyTemperature As Boolean = True         'Display the Average Daily Temperature graph
    Public Property IsShowOperationDays As Boolean = True         'Display the Operation Days graph
    Public Property IsShowCapacityTrend As Boolean = True         'Display the Capacity Trend graph
    Public Property IsShowMonthlyPowerConsumption As Boolean = True         'Display the Monthly Power Consumption Trend graph
    Public Property IsShowWeeklyPowerConsumption As Boolean = True         'Display the Weekly Power Consumption Trend graph
    Public Property IsShowMonthlyEnergyCostTrend As Boolean = True         'Display the Monthly Energy Cost Trend graph
    Public Property IsShowWeeklyEnergyCostTrend As Boolean = True         'Display the Weekly Energy Cost Trend graph
    Public Property IsShowYearlyOutdoorTemperature As Boolean = True        'Display the Yearly Outdoor Temperature graph
    Public Property IsShowAnnualEnergyCost As Boolean = True        'Display the Annual Energy Cost graph
    Public Property IsShowAnnualOutdoorActiveHours As Boolean = True        'Display the Annual Outdoor Active Hours graph
#End Region

    ''' <summary>
    ''' Number of enabled charts, computed by GetPageCnt. It stays 0 until that method runs, and
    ''' while it is 0 UpdateSheet produces nothing.
    ''' </summary>
    Private _graphCount As Integer = 0

#Region "Constructor/Destructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="document">Document object</param>
    ''' <param name="ts">Tubing system object</param>
    ''' <param name="pageNumber">Page number object</param>
    Public Sub New(document As Document, ts As TubingSystem, pageNumber As Belnedex.ExBook.EC.PageNumber)
        MyBase.New(document, pageNumber)

        'Set Parameter(Normal)
        _tsList.Add(ts)
        ' The layout comes from base sheet 24, and the new sheet goes right after sheet 14, as
        ' ReportSheetOf_23's does.
        Me.BaseSheetName = Me.GetSheetName(24)
        Me.InsertAfterSheetName = Me.GetSheetName(14)

        ' The index entries and the sheet name all start with the trimmed system name. The
        ' sub-index joins a localized suffix with a space, and the sheet name joins it with an
        ' underscore.
        Me.IndexName = Me.TubingSystem.SystemName.Trim
        Me.SubIndexName = Me.TubingSystem.SystemName.Trim & " " & Me.GetString("D0066F0001").Trim
        '''Sheet name
        Me._sheetName = Me.TubingSystem.SystemName.Trim & "_" & Me.GetString("D0066F0001").Trim

    End Sub
#End Region

#Region "Public Function/Sub"

    ''' <summary>
    ''' Update the sheet.
    ''' </summary>
    ''' <param name="sheet">Target sheet</param>
    ''' <returns>Function result code</returns>
    Public Overrides Function UpdateSheet(sheet As Belnedex.ExBook.EC.ExSheet) As Boolean

        ' Next chart slot. It starts at 1 and advances only past charts that were placed, so the
        ' enabled charts fill the slots with no gaps.
        Dim index As Integer = 1
        Dim res As Boolean = False
        Me.Mode = Modes.Output

        ' False is returned, leaving the sheet untouched, when the tubing system fails the check
        ' or has no entry in the seasonal data's system key list.
        If Me.checkTS(Me.TubingSystem, False) = False Then
            Return res
        End If
        Dim spcData As DataSPC = Me._document.SeasonalPowerConsumption.DataSPC
        Dim key As Integer = Me.TubingSystem.Key

        '最低でも1つ必要
        If _graphCount = 0 OrElse Not spcData.SystemKeyList.Contains(key) Then
            Return res
        End If

        Me.TubingSystem.GetTypicalFixedOutdoorUnit()
        'メイン出力
        '値の抽出

        Me.setSheetTitle(sheet)

        'Initialize sheet.
        Me.InitializeSheet(sheet, _pageRowCnt, _headRowCnt, False)

        sheet.SetValue(Ckey.SystemName, Me.TubingSystem.SystemName)

        ' The outdoor minimum and maximum are taken from the whole temperature table and handed to
        ' the chart dialog as strings.
        Dim temperature As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) = _document.SeasonalPowerConsumption.WeatherData.Temperature
        Dim outdoorTempMinAndMax = _document.SeasonalPowerConsumption.WeatherData.GetOutdoorTempMinAndMax(temperature)

        'Get GraphDialog
        Dim chartdialog As New GraphDialog_2(spcData, _document.SeasonalPowerConsumption, _document.SeasonalPowerConsumption.WeatherData.Temperature, _document.TubingSystems(key), outdoorTempMinAndMax.MinTemperature.ToString(), outdoorTempMinAndMax.MaxTemperature.ToString(), True)

        ' Each enabled chart is rendered by its Get...Chart call into the matching bitmap property
        ' on SeasonalPowerConsumption and then placed in the next slot. The Finally disposes those
        ' bitmaps even if rendering or placement throws. Placement order follows this sequence,
        ' not the property order, so the capacity trend lands after the weekly power chart. For
        ' example, with only operation days and capacity trend enabled, they take slots 1 and 2.
        Try
            'Get chart image.

            If _isShowAverageDailyTemperature Then
                chartdialog.GetAverageChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartAverageDailyTemperatureBitmap, index, sheet)
                index += 1
            End If
            If _isShowOperationDays Then
                chartdialog.GetOperationDaysChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartOperationDaysBitmap, index, sheet)
                index += 1
            End If
            If _isShowMonthlyPowerConsumption Then
                chartdialog.GetMonthlyPowerChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartMonthlyPowerConsumptionTrendBitmap, index, sheet)
                index += 1
            End If
            If _isShowWeeklyPowerConsumption Then
                chartdialog.GetWeeklyPowerChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartWeeklyPowerConsumptionTrendBitmap, index, sheet)
                index += 1
            End If
            If _isShowCapacityTrend Then
                chartdialog.GetCapacityChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartCapacityTrendBitmap, index, sheet)
                index += 1
            End If
            If _isShowMonthlyEnergyCostTrend Then
                chartdialog.GetMonthlyCostChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartMonthlyEnergyCostTrendBitmap, index, sheet)
                index += 1
            End If
            If _isShowWeeklyEnergyCostTrend Then
                chartdialog.GetWeeklyCostChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartWeeklyEnergyCostTrendBitmap, index, sheet)
                index += 1
            End If
            If _isShowAnnualEnergyCost Then
                chartdialog.GetAnnualEnergyCostChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartAnnualEnergyCostBitmap, index, sheet)
                index += 1
            End If
            If _isShowYearlyOutdoorTemperature Then
                chartdialog.GetTotalTemperatureChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartYearlyOutdoorTemperatureBitmap, index, sheet)
                index += 1
            End If
            If _isShowAnnualOutdoorActiveHours Then
                chartdialog.GetAnnualOutdoorActiveHoursChart()
                SetChartImage(_document.SeasonalPowerConsumption.ChartAnnualOutdoorActiveHoursBitmap, index, sheet)
                index += 1
            End If


        Finally
            'Dispose chart bitmap.
            _document.SeasonalPowerConsumption.DisposeChartBitmap()
        End Try

        'Check offset
        If (Me.PrePageCnt = 2) Then
            'If there is an exError, the next page will not be included due to the low-quality print setting.
            'It is necessary to offset the low-quality print.
            Me.OffsetRow = _pageRowCnt
            ' FinalizeSheet runs only for the two-page layout, after OffsetRow has been moved to
            ' the start of the second page.
            Me.FinalizeSheet(sheet)
        End If

        'Defined of multi page option.
        Dim rowH As Double = sheet.XlBook.Pos(0, 5).RowHeight
        ' Copies the height of the template row at offset 5 to rows 5 through 62 of each page. On
        ' page 2 the target rows run from 62+5=67 to 124, so the second page matches the first.
        For i As Integer = 1 To Me.PrePageCnt
            For j As Integer = 5 To _pageRowCnt
                sheet.XlBook.Pos(0, (i - 1) * _pageRowCnt + j).RowHeight = rowH
            Next
        Next

        '目次データ
        res = True

        Return res

    End Function

    ''' <summary>
    ''' Set chart image.
    ''' </summary>
    ''' <param name="bitmap">Bitmap to be added.</param>
    ''' <param name="chartNumber">Figure number to be added.</param>
    ''' <param name="sheet">Sheet to be added.</param>
    Public Sub SetChartImage(bitmap As Bitmap, chartNumber As Integer, ByRef sheet As Belnedex.ExBook.EC.ExSheet)
        ' Slots must be filled in ascending order. Case 7 appends the second page, and cases 8 to
        ' 10 write into it using sheet.PageRows as the row offset, so they rely on that page
        ' already existing. Numbers outside 1 to 10 match no case and place nothing. For example,
        ' chart 9 goes into the third slot's area, shifted down one page.
        Select Case chartNumber
            Case 1
                SetImage(sheet, Ckey.Chart1Start, Ckey.Chart1End, 0, bitmap, False, 0, 0, 0, 0)
            Case 2
                SetImage(sheet, Ckey.Chart2Start, Ckey.Chart2End, 0, bitmap, False, 0, 0, 0, 0)
            Case 3
                SetImage(sheet, Ckey.Chart3Start, Ckey.Chart3End, 0, bitmap, False, 0, 0, 0, 0)
            Case 4
                SetImage(sheet, Ckey.Chart4Start, Ckey.Chart4End, 0, bitmap, False, 0, 0, 0, 0)
            Case 5
                SetImage(sheet, Ckey.Chart5Start, Ckey.Chart5End, 0, bitmap, False, 0, 0, 0, 0)
            Case 6
                SetImage(sheet, Ckey.Chart6Start, Ckey.Chart6End, 0, bitmap, False, 0, 0, 0, 0)
            Case 7
                AddNewPage(sheet, sheet.PageRows, False)
                SetImage(sheet, Ckey.Chart1Start, Ckey.Chart1End, sheet.PageRows, bitmap, False, 0, 0, 0, 0)
            Case 8
                SetImage(sheet, Ckey.Chart2Start, Ckey.Chart2End, sheet.PageRows, bitmap, False, 0, 0, 0, 0)
            Case 9
                SetImage(sheet, Ckey.Chart3Start, Ckey.Chart3End, sheet.PageRows, bitmap, False, 0, 0, 0, 0)
            Case 10
                SetImage(sheet, Ckey.Chart4Start, Ckey.Chart4End, sheet.PageRows, bitmap, False, 0, 0, 0, 0)
        End Select
    End Sub

    ''' <summary>
    ''' Get the page count.
    ''' </summary>
    ''' <param name="exSheet">Target sheet</param>
    ''' <param name="isReacquire">Reacquisition flag</param>
    ''' <returns>Page count</returns>
    Public Overrides Function GetPageCnt(exSheet As Belnedex.ExBook.EC.ExSheet, Optional isReacquire As Boolean = False) As Integer

        Dim resCnt As Integer

        ' A PrePageCnt of -1 together with a return of 0 marks that no sheet is produced. The same
        ' happens when the system has no seasonal data or when no chart is enabled.
        If Me.checkTS(Me.TubingSystem, False) = False Then
            Me.PrePageCnt = -1
            Return 0
        End If
        Dim SystemKeyList As List(Of Integer) = Me._document.SeasonalPowerConsumption.DataSPC.SystemKeyList
        If SystemKeyList Is Nothing OrElse Not SystemKeyList.Contains(Me.TubingSystem.Key) Then
            '登録されていない時はシートを作成しない
            Me.PrePageCnt = -1
            Return 0
        End If
        ' Reset before counting so that repeated calls do not accumulate.
        _graphCount = 0
        If Me.IsShowAverageDailyTemperature Then
            _graphCount += 1
        End If
        If Me.IsShowOperationDays Then
            _graphCount += 1
        End If
        If Me.IsShowCapacityTrend Then
            _graphCount += 1
        End If
        If Me.IsShowMonthlyPowerConsumption Then
            _graphCount += 1
        End If
        If Me.IsShowWeeklyPowerConsumption Then
            _graphCount += 1
        End If
        If Me.IsShowMonthlyEnergyCostTrend Then
            _graphCount += 1
        End If
        If Me.IsShowWeeklyEnergyCostTrend Then
            _graphCount += 1
        End If
        If Me.IsShowAnnualEnergyCost Then
            _graphCount += 1
        End If
        If Me.IsShowYearlyOutdoorTemperature Then
            _graphCount += 1
        End If
        If Me.IsShowAnnualOutdoorActiveHours Then
            _graphCount += 1
        End If
        If (_graphCount = 0) Then
            Me.PrePageCnt = -1
            Return 0
        End If
        ' One page holds six slots, so 1 to 6 charts need one page and 7 to 10 charts need two.
        ' For example, eight enabled charts give a PrePageCnt of 2.
        If _graphCount <= 6 Then
            'ページ数
            Me.PrePageCnt = 1
        Else
            'ページ数
            Me.PrePageCnt = 2
        End If

        'ページ数をセット
        resCnt = Me.PrePageCnt

        Return resCnt

    End Function


    ''' <summary>
    ''' Set the sheet title.
    ''' </summary>
    ''' <param name="exSheet">Target sheet</param>
    Private Sub setSheetTitle(exSheet As Belnedex.ExBook.EC.ExSheet)
        ' Writes the two fixed title strings. The third title cell is filled only in simple mode
        ' when producing Excel output.
        exSheet.SetValue(TitleCkey.Title001, Me.GetString("D0066F0000"))
        exSheet.SetValue(TitleCkey.Title002, GetString("D0004F0024"))
        If (RootConstants.IsSimpleMode AndAlso Me.ProcessingMode = OutputMode.Excel) Then
            exSheet.SetValue(TitleCkey.Title10001, Me.GetString("D0059F0022"))
        End If
    End Sub


#End Region

End Class
