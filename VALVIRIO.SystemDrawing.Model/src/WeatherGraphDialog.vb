''' <summary>
''' Builds two charts from a month, day and reading temperature table passed to the constructor: a
''' line chart of each day's mean reading, and a column chart counting how many readings fall on
''' each whole degree. The constructor stores the table in _weatherData before calling the two chart
''' setup methods, because both of them iterate that field. Each setup method copies values into a
''' one-table DataSet, turns every column after the first into a series plotted against the first
''' column, sizes the axes from the min and max temperatures passed in, and then binds.
''' AverageDayTemperature and TotalTemperatureHours each reduce one day's readings, and
''' CheckMaxValue finds the tallest column so the hours axis can be sized.
''' </summary>
Public Class WeatherGraphDialog
    Inherits DialogBaseBase

    '''<summary>
    ''' Global Variables
    ''' </summary>
    ''' <remarks>Holds weather data.</remarks>
    Private _weatherData As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) = Nothing

    Public Sub New(ByVal weatherData As Dictionary(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))), ByVal minTemperature As Decimal, ByVal maxTemperature As Decimal)
        MyBase.New
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.initializeWindow(Me)
        ' This must run before the two chart calls below, since both read _weatherData rather than
        ' taking the table as an argument.
        Me._weatherData = weatherData
        SetAverageDailyTemperatureChart(minTemperature, maxTemperature)
        SetTotalTemperatureChart(minTemperature, maxTemperature)

    End Sub

    Private Sub SetAverageDailyTemperatureChart(ByVal minTemperature As Decimal, ByVal maxTemperature As Decimal)
        Dim dSData As New DataSet
        Dim dtChartData As New DataTable
        Dim drRow As DataRow
        Dim xVal As Integer = 0
        Dim xAxisCnt As Integer = 1

        ' Set the Columns of the datatable
        dtChartData.Columns.Add("Date", Type.GetType("System.String"))
        dtChartData.Columns.Add("Temperature", Type.GetType("System.Decimal"))

        'Starting from January 1st to December 31st
        For Each month As KeyValuePair(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) In Me._weatherData
            ' The outer key becomes the first part of the label, so month key 3 with day key 14
            ' gives the X label "3/14".
            xVal = month.Key
            For Each day As KeyValuePair(Of Integer, Dictionary(Of Integer, Decimal)) In month.Value
                Dim yVal As Integer = day.Key
                Dim dateStr As String = xVal.ToString() + "/" + yVal.ToString()
                drRow = dtChartData.NewRow
                drRow.Item("Date") = dateStr
                ' Each row's Y value is the mean of all that day's readings; the inner keys of the
                ' day dictionary are never read.
                drRow.Item("Temperature") = Me.AverageDayTemperature(day.Value)

                dtChartData.Rows.Add(drRow)
                xAxisCnt = xAxisCnt + 1
            Next
        Next
        dSData.Tables.Add(dtChartData)

        ' Only the source is assigned here; points are created later by DataBind, once the series
        ' are configured.
        Me._tempOfDayChart.DataSource = dSData

        ' Starting at 1 skips column 0 ("Date"), which is the X member, so with these two columns
        ' exactly one series, "Temperature", is added.
        For y As Integer = 1 To dSData.Tables(0).Columns.Count - 1
            Dim columnName As String = dSData.Tables(0).Columns(y).ColumnName
            ' Add new series on the chart
            Me._tempOfDayChart.Series.Add(columnName)

            ' Set the Chart Type
            Me._tempOfDayChart.Series(columnName).ChartType = DataVisualization.Charting.SeriesChartType.Line

            ' Set the Series data source
            Me._tempOfDayChart.Series(columnName).XValueMember = dSData.Tables(0).Columns(0).ColumnName.ToString()
            Me._tempOfDayChart.Series(columnName).YValueMembers = columnName

            ' Other optional propertie
            Me._tempOfDayChart.Series(columnName).BorderWidth = 1
            Me._tempOfDayChart.Series(columnName).Color = Color.Blue
        Next
        '' Grid Setup
        'Set the Title for the x and y series
        Me._tempOfDayChart.ChartAreas(0).AxisX.Title = getString("D0066F0031")      'Date
        Me._tempOfDayChart.ChartAreas(0).AxisY.Title = getString("D0066F0030")      'Temperature

        'Set the min and max value for the x and y series
        Me._tempOfDayChart.ChartAreas(0).AxisX.Minimum = 0
        ' The Y range is padded one degree each way, so a min of 2.5 and a max of 28 give an axis
        ' from 1.5 to 29.
        Me._tempOfDayChart.ChartAreas(0).AxisY.Minimum = Decimal.Subtract(minTemperature, 1)
        Me._tempOfDayChart.ChartAreas(0).AxisX.Maximum = 365
        Me._tempOfDayChart.ChartAreas(0).AxisY.Maximum = Decimal.Add(maxTemperature, 1)

        'Set the Interval for the x and y series
        Me._tempOfDayChart.ChartAreas(0).AxisX.Interval = 50
        ' A spread under 30 degrees gets ticks every 3, otherwise every 10; 2.5 to 28 (spread
        ' 25.5) uses 3, and -5 to 35 (spread 40) uses 10.
        If Decimal.Compare(Decimal.Subtract(maxTemperature, minTemperature), 30) < 0 Then
            Me._tempOfDayChart.ChartAreas(0).AxisY.Interval = 3
        Else
            Me._tempOfDayChart.ChartAreas(0).AxisY.Interval = 10
        End If

        'Set the LineWidth
        Me._tempOfDayChart.ChartAreas(0).AxisX.LineWidth = 2
        Me._tempOfDayChart.ChartAreas(0).AxisY.LineWidth = 2

        'Set LineStyle
        Me._tempOfDayChart.ChartAreas(0).AxisX.MinorGrid.Enabled = False
        Me._tempOfDayChart.ChartAreas(0).AxisY.MinorGrid.Enabled = False

        Me._tempOfDayChart.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        Me._tempOfDayChart.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.Gray
        Me._tempOfDayChart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        Me._tempOfDayChart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

        For SeriesCount = 0 To Me._tempOfDayChart.Series.Count - 1
            ' The EmptyPointValue custom attribute set to "Zero" makes the chart draw points with
            ' no value at zero instead of leaving a gap.
            Me._tempOfDayChart.Series(SeriesCount)("EmptyPointValue") = "Zero"
        Next

        ' The legend is removed because each chart carries a single series, whose colour and axis
        ' titles already identify it.
        Me._tempOfDayChart.Legends.Clear()
        Me._tempOfDayChart.DataBind()

        Me._tempOfDayChart.Titles.Add(getString("D0066F0020"))   '"Weather Data")
    End Sub


    Public Function AverageDayTemperature(ByVal dayTemperatures As Dictionary(Of Integer, Decimal)) As Decimal
        Dim result As Decimal = Decimal.Zero

        For Each temperature In dayTemperatures
            result = Decimal.Add(result, temperature.Value)
        Next

        ' Divides by the number of readings, so 24 readings summing to 240 give 10, and
        ' 12 readings summing to 120 give 10.
        If dayTemperatures.Count = 0 Then
            ' With no readings the sum is still zero, so an empty day is charted as 0 rather than
            ' causing a division by zero.
            Return result
        End If
        Return Decimal.Divide(result, dayTemperatures.Count)
    End Function

    Private Sub SetTotalTemperatureChart(ByVal minTemperature As Decimal, ByVal maxTemperature As Decimal)
        Dim dSData As New DataSet
        Dim dtChartData As New DataTable
        Dim drRow As DataRow
        ' Maps each rounded degree to the number of readings at that degree, accumulated over
        ' every day of every month.
        Dim calResult As New Dictionary(Of Decimal, Integer)
        ' Set the Columns of the datatable
        dtChartData.Columns.Add("Temperature", Type.GetType("System.Decimal"))
        dtChartData.Columns.Add("Hours", Type.GetType("System.Int32"))

        'Starting from January 1st to December 31st
        For Each month As KeyValuePair(Of Integer, Dictionary(Of Integer, Dictionary(Of Integer, Decimal))) In Me._weatherData
            For Each day As KeyValuePair(Of Integer, Dictionary(Of Integer, Decimal)) In month.Value
                Me.TotalTemperatureHours(calResult, day.Value)
            Next
        Next

        ' Rows follow the dictionary's enumeration order, but the X column is a Decimal, so the
        ' columns are placed by value on the axis.
        For Each temp In calResult
            drRow = dtChartData.NewRow
            drRow.Item("Temperature") = temp.Key
            drRow.Item("Hours") = temp.Value
            dtChartData.Rows.Add(drRow)
        Next

        dSData.Tables.Add(dtChartData)

        Me._tempHoursChart.DataSource = dSData

        For y As Integer = 1 To dSData.Tables(0).Columns.Count - 1
            Dim columnName As String = dSData.Tables(0).Columns(y).ColumnName
            ' Add new series on the chart
            Me._tempHoursChart.Series.Add(columnName)

            ' Set the Chart Type
            Me._tempHoursChart.Series(columnName).ChartType = DataVisualization.Charting.SeriesChartType.Column

            ' Set the Series data source
            Me._tempHoursChart.Series(columnName).XValueMember = dSData.Tables(0).Columns(0).ColumnName.ToString()
            Me._tempHoursChart.Series(columnName).YValueMembers = columnName

            ' Other optional propertie
            Me._tempHoursChart.Series(columnName).Color = Color.Blue
        Next
        '' Grid Setup
        'Set the Title for the x and y series
        Me._tempHoursChart.ChartAreas(0).AxisX.Title = getString("D0066F0030")      'Temperature
        Me._tempHoursChart.ChartAreas(0).AxisY.Title = getString("D0066F0032")      'Hours

        ' The limits are rounded half away from zero, the same rule used for the bucket keys, so
        ' the edge buckets line up with the axis; a min of 2.5 rounds to 3, and the axis then
        ' starts at 2.
        Dim minTemp As Decimal = Math.Round(minTemperature, MidpointRounding.AwayFromZero)
        'Set the min and max value for the x and y series

        Me._tempHoursChart.ChartAreas(0).AxisX.Minimum = Decimal.Subtract(minTemp, 1)
        Me._tempHoursChart.ChartAreas(0).AxisY.Minimum = 0
        Dim maxTemp As Decimal = Math.Round(maxTemperature, MidpointRounding.AwayFromZero)

        ' The Y axis is given 50 above the tallest column, so a peak count of 420 gives a maximum
        ' of 470.
        Dim maxHours As Decimal = Me.CheckMaxValue(calResult)
        Me._tempHoursChart.ChartAreas(0).AxisX.Maximum = Decimal.Add(maxTemp, 1)
        Me._tempHoursChart.ChartAreas(0).AxisY.Maximum = Decimal.Add(maxHours, 50)

        'Set the Interval for the x and y series
        If Decimal.Compare(Decimal.Subtract(maxTemp, minTemp), 30) < 0 Then
            ' This uses the rounded spread: 3 and 28 give a spread of 25, so the ticks fall every
            ' 3 degrees; a spread of 30 or more uses 5.
            Me._tempHoursChart.ChartAreas(0).AxisX.Interval = 3
        Else
            Me._tempHoursChart.ChartAreas(0).AxisX.Interval = 5
        End If

        ' Peak counts below 1000 get ticks every 50, otherwise every 500, which keeps the number
        ' of gridlines manageable for large counts.
        If Decimal.Compare(maxHours, 1000) < 0 Then
            Me._tempHoursChart.ChartAreas(0).AxisY.Interval = 50
        Else
            Me._tempHoursChart.ChartAreas(0).AxisY.Interval = 500
        End If

        'Set the LineWidth
        Me._tempHoursChart.ChartAreas(0).AxisX.LineWidth = 2
        Me._tempHoursChart.ChartAreas(0).AxisY.LineWidth = 2

        'Set LineStyle
        Me._tempHoursChart.ChartAreas(0).AxisX.MinorGrid.Enabled = False
        Me._tempHoursChart.ChartAreas(0).AxisY.MinorGrid.Enabled = False

        Me._tempHoursChart.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        Me._tempHoursChart.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.Gray
        Me._tempHoursChart.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        Me._tempHoursChart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

        For SeriesCount = 0 To Me._tempHoursChart.Series.Count - 1
            Me._tempHoursChart.Series(SeriesCount)("EmptyPointValue") = "Zero"
        Next

        Me._tempHoursChart.Legends.Clear()
        Me._tempHoursChart.DataBind()

        Me._tempHoursChart.Titles.Add(getString("D0066F0027"))   '"Weather Data")
    End Sub

    ''' <summary>
    ''' Adds one to the bucket of each reading in the day, after rounding half away from zero, so
    ''' 12.5 goes to 13, -12.5 to -13 and 12.4 to 12. The dictionary is changed in place, so calls
    ''' for successive days keep adding to the same totals.
    ''' </summary>
    Private Sub TotalTemperatureHours(ByRef totalHours As Dictionary(Of Decimal, Integer), ByVal dayTemperature As Dictionary(Of Integer, Decimal))
        Dim tempDegree As Decimal = Decimal.Zero
        ' The starting value is never used, because it is overwritten before each increment.
        Dim hours As Integer = 1
        For Each temp In dayTemperature
            tempDegree = Math.Round(temp.Value, MidpointRounding.AwayFromZero)
            If totalHours.ContainsKey(tempDegree) Then
                hours = totalHours.Item(tempDegree)
                hours = hours + 1
                totalHours.Item(tempDegree) = hours
            Else
                totalHours.Add(tempDegree, 1)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the bucket counts, sorts them ascending and returns the last one, which is the
    ''' largest; counts {10:3, 11:7, 12:5} sort to [3, 5, 7] and give 7.
    ''' </summary>
    Private Function CheckMaxValue(ByVal calResult As Dictionary(Of Decimal, Integer)) As Integer
        Dim total As New List(Of Integer)
        total = calResult.Values.ToList
        total.Sort()
        Dim listCnt As Integer = total.Count - 1
        Return total(listCnt)
    End Function
End Class
