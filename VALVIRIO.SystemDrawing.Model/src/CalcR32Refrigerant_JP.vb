' Evaluates how much R32 refrigerant a tubing system holds against the size of each room it
' serves. It fills display properties with the resulting area class and limits, and draws a line
' chart of threshold charge against floor area. Calc_Room must run first: it loads room dimensions
' and the system charge into private fields, sets the public results and discards any earlier
' chart, so the next read of Graph rebuilds it through IntializeChart, CreateChart, GetData and
' AddDataRow. The shared routines Calc_SV, UgFloorCheck and CheckOutdoorPosition check a whole
' system and report findings by adding items to its ErrorLists, with sub-messages filled in by
' ReplaceErrorText. Calc_SV reads AreaState from each room's R32InformationJP, so its outcome
' depends on those room results being current. Coefficients come from FixedDatas.DefaultValues by
' key, each with a built-in fallback when the key is absent.
Imports System.Windows.Forms.DataVisualization.Charting
Imports MultiLanguageUtility

Public Class CalcR32Refrigerant_JP
#Region "プロパティ"
    ''' <summary>
    ''' 冷媒量のエリア
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AreaState As GlobalModule.R32GraphAreas = GlobalModule.R32GraphAreas.none
    ''' <summary>
    ''' 冷媒量のエリア(表示用)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property AreaStateText As String = "n/a"
    ''' <summary>
    ''' 安全装置が不要でなければならない最大冷媒量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NoSafeVol As Decimal = 0D
    ''' <summary>
    ''' 安全装置が不要でなければならない最大冷媒量(表示用)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property NoSafeText As String = ""
    ''' <summary>
    ''' 冷媒量の上限値
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LowestLimitVol As Decimal = 0D
    ''' <summary>
    ''' 冷媒量の上限値(表示用)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LowestLimitText As String = ""
    ''' <summary>
    ''' グラフ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Graph As Chart
        Get
            ' Built lazily: Calc_Room sets _graph to Nothing, so the first read after a new
            ' calculation builds a fresh chart from the current fields.
            If _graph Is Nothing Then
                CreateChart()
            End If
            Return _graph
        End Get
    End Property
    ''' <summary>
    ''' Filled by Calc_SV, not Calc_Room, on the room behind a shutoff valve: the per-volume bound
    ''' times room volume, with text "&lt;= x.xx", or 0 and "－" when the room volume is zero.
    ''' </summary>
    Public Property SVDownstreamSafeVol As Decimal = 0D
    Public Property SVDownstreamSafeText As String = ""
#End Region
    ''' <summary>
    ''' グラフ用定数関連
    ''' </summary>
    ''' <remarks></remarks>
    Private AreaStr As String = "面積(m2)"
    ''' <summary>
    ''' X-axis window in m2 and the spacing of chart rows; GetData steps by AreaStep, so the default
    ''' window yields rows at 5, 10, … 230, a width of 225.
    ''' </summary>
    Private Const AreaMin As Integer = 5
    Private Const AreaMax As Integer = 230
    Private Const AreaStep As Integer = 5
    Private RefYStr As String = "総冷媒量(kg)"
    Private Const RefrigerantMin As Integer = 0
    ''' <summary>
    ''' Initial Y-axis maximum only; CreateChart replaces the axis maximum from _maxAreaRef once the
    ''' data is known.
    ''' </summary>
    Protected _refrigerantMax As Integer = 150 'MaxRefrigerant
    Protected _graphDataSet As DataSet = Nothing
    Protected _graphArea As GlobalModule.R32GraphAreas = GlobalModule.R32GraphAreas.none
    Protected _graphAreaText As String = "-"
    Protected _graph As Chart = Nothing
    ''' <summary>
    ''' Written into the RefMAX column of every chart row, which draws the dashed horizontal limit
    ''' line.
    ''' </summary>
    Dim _maxRefrigerant As Decimal = 150D ' MaxRefrigerant	
    ''' <summary>
    ''' System additional charge loaded by Calc_Room; plotted as the single Value point and divided
    ''' by room volume to pick the area class.
    ''' </summary>
    Dim _tsRefrigerant As Decimal = 0D
    Private LineA As String = "判定冷媒量"
    Private Const RefMAX As String = "冷媒量上限"
    Private Const Value As String = "Value"
    Private _roomName As String = ""
    ''' <summary>
    ''' Room floor area held as a whole number, so both the ratio and the chart use the converted
    ''' value rather than a fractional one.
    ''' </summary>
    Private _area As Integer = 0
    Private _height As Decimal = 0D
    Private _lowest As Boolean = False
    ''' <summary>
    ''' Threshold charge at the right edge of the chart, set by AddDataRow and read by CreateChart
    ''' to pick the Y-axis maximum.
    ''' </summary>
    Private _maxAreaRef As Decimal = 0D
    Private NoMeasures As String = "安全対策不要"
    Private SafetyMeasures As String = "安全対策必要"
    ''' <summary>
    ''' Builds the one table the chart binds to. Column order matters: AddDataRow writes by index 0
    ''' to 3, and IntializeChart treats column 0 as X and every later column as a series named after
    ''' it.
    ''' </summary>
    Public Sub New()
        _graphDataSet = New DataSet
        Dim dt As New DataTable
        dt.Columns.Add(AreaStr, GetType(Int16))
        dt.Columns.Add(RefMAX, GetType(Decimal))
        dt.Columns.Add(LineA, GetType(Decimal))
        dt.Columns.Add(Value, GetType(Decimal))
        _graphDataSet.Tables.Add(dt)
    End Sub

    ''' <summary>
    ''' 室毎の計算処理
    ''' </summary>
    ''' <param name="rm">室オブジェクト</param>
    ''' <param name="ts">配管システムオブジェクト</param>
    ''' <remarks></remarks>
    Public Sub Calc_Room(ByVal rm As Room, ByVal ts As TubingSystem, ByVal typeInf As TypingR32Info)
        ' Missing inputs or a non-R32 system leave every result property at its previous value,
        ' because the resets below are skipped.
        If rm Is Nothing OrElse ts Is Nothing OrElse ts.isR32VRF = False Then
            Return
        End If
        ' Discarding the chart here forces Graph to rebuild it with the new room and charge.
        _graph = Nothing

        ' Typing info, when given, overrides the room's own name, area, height and lowest-floor
        ' flag.
        If typeInf Is Nothing Then
            _roomName = rm.RoomName
            _area = Convert.ToInt32(rm.Area)
            _height = rm.Height
            _lowest = rm.LowestCheck
        Else
            _roomName = typeInf.RoomName
            _area = typeInf.Area
            _height = typeInf.Height
            _lowest = typeInf.LowestChk
        End If
        ' The charge is taken for the system as a whole, so every room served by this system is
        ' judged against the same total.
        _tsRefrigerant = ts.AdditionalChargeAmount(True)

        ' Results are reset before any early return below, so a room that exits early never shows
        ' values left from a previous room.
        Me.AreaState = GlobalModule.R32GraphAreas.none
        Me.AreaStateText = String.Empty
        Me.NoSafeVol = 0D
        Me.NoSafeText = "－"
        Me.LowestLimitVol = 0D
        Me.LowestLimitText = "－"

        '遮断弁の有無
        Dim isExitShutoffValve = False
        Dim shutoffValveItems = ts.ShutoffValves.Where(Function(sv) sv.RoomKey = rm.Key)
        If shutoffValveItems.Any() Then
            isExitShutoffValve = True
        End If

        '室内ユニットの有無
        Dim isExitIndoorUnit = False
        Dim indoorUnitItems = ts.IndoorUnits.Where(Function(iu) iu.RoomKey = rm.Key)
        ' The flag is set to True when the room has no indoor unit, despite its name.
        If indoorUnitItems.Any() = False Then
            '室内機が無い場合は判定しない
            isExitIndoorUnit = True
        End If

        ' A room with neither a shutoff valve nor an indoor unit gets only a status text;
        ' AreaState stays none and no limits are computed.
        If isExitShutoffValve = False AndAlso isExitIndoorUnit = True Then
            Me.AreaStateText = "室内ユニット未設置"
            Return
        End If


        ' Fallbacks apply when master data lacks keys 167 to 169: the total charge limit, the
        ' lowest-floor ratio limit and the common ratio limit.
        Dim maxRefrigerantVal As Decimal = 150D
        If FixedDatas.DefaultValues.ContainsKey(167) Then
            maxRefrigerantVal = FixedDatas.DefaultValues.Item(167).Value
        End If
        '** low temperature area - max
        Dim maxPipingVal As Decimal = 0.307D
        If FixedDatas.DefaultValues.ContainsKey(168) Then
            maxPipingVal = FixedDatas.DefaultValues.Item(168).Value
        End If
        '** common area min
        Dim comonAreaVal As Decimal = 0.0767D
        If FixedDatas.DefaultValues.ContainsKey(169) Then
            comonAreaVal = FixedDatas.DefaultValues.Item(169).Value
        End If

        ' A charge above the limit is rejected before room size is looked at, so even a room
        ' without dimensions becomes AreaD.
        If _tsRefrigerant > maxRefrigerantVal Then
            '設置不可
            Me.AreaState = GlobalModule.R32GraphAreas.AreaD
            Me.AreaStateText = "設置不可"
            Return
        End If

        ' With zero height or zero area no ratio can be formed, and the class and limits keep
        ' their reset values.
        If _height <> 0D AndAlso _area <> 0 Then

            ' Charge per room volume decides the class. Example: 4 kg in a 20 m2 room of height
            ' 2.5 gives 4 / 50 = 0.08, above 0.0767, so AreaB; a lowest-floor room stays AreaB
            ' because 0.08 is not above 0.307.
            Dim ratioRef = _tsRefrigerant / (_height * _area)
            If ratioRef <= comonAreaVal Then  ''色表示しない
                Me.AreaState = GlobalModule.R32GraphAreas.AreaA
                Me.AreaStateText = "n/a"
            Else
                Me.AreaState = GlobalModule.R32GraphAreas.AreaB
                ' The required-measures text depends on whether this room already has a shutoff
                ' valve.
                If isExitShutoffValve Then
                    Me.AreaStateText = "検知警報機I/F+遮断機"
                Else
                    Me.AreaStateText = "検知警報機+(遮断機 or 換気設備)"
                End If

                ' Only lowest-floor rooms get the stricter cut-off that turns AreaB into AreaD.
                If _lowest Then
                    If ratioRef > maxPipingVal Then
                        Me.AreaState = GlobalModule.R32GraphAreas.AreaD
                        Me.AreaStateText = "設置不可"
                    End If
                End If

            End If

            ' The allowed charge is truncated, not rounded, to three decimals, so the shown limit
            ' never exceeds the exact product. Example: 0.0767 × 2.7 × 13 = 2.69217, times 1000 is
            ' 2692.17, truncated to 2692, giving 2.692 and "<= 2.692".
            Dim comParam = comonAreaVal * _height * _area * 1000D
            comParam = Math.Truncate(comParam)
            Me.NoSafeVol = comParam / 1000D
            Me.NoSafeText = "<= " & Me.NoSafeVol.ToString("0.000")

            ' Rooms that are not on the lowest floor keep LowestLimitVol at 0 and show only the
            ' fixed 150 text.
            If _lowest Then
                comParam = maxPipingVal * _height * _area * 1000D
                comParam = Math.Truncate(comParam)
                Me.LowestLimitVol = comParam / 1000D
                Me.LowestLimitText = "<= " & Me.LowestLimitVol.ToString("0.000")
            Else
                Me.LowestLimitText = "<= 150"
            End If

        End If

    End Sub

    ''' <summary>
    ''' Creates the chart shell with one series per data column after the first, fixed axes and a
    ''' manually placed legend. CreateChart depends on ChartAreas(0), the named series and
    ''' Legends(0) existing afterwards.
    ''' </summary>
    Private Sub IntializeChart()

        _graph = New Chart

        ' Only Japanese builds set an explicit font; axis, title and legend fonts below all copy
        ' _graph.Font, so this choice flows through the whole chart.
        If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
            _graph.Font = New System.Drawing.Font("Meiryo UI", 9)
        End If

        _graph.Width = 480
        _graph.Height = 320
        _maxAreaRef = 0D

        ' 線毎にSeriesを作成
        _graph.Series.Clear()
        ' Starting at 1 skips the area column, which becomes the shared X value of every series.
        For i As Integer = 1 To _graphDataSet.Tables(0).Columns.Count - 1


            Dim columnNm As String = _graphDataSet.Tables(0).Columns(i).ColumnName
            _graph.Series.Add(columnNm)

            _graph.Series(columnNm).ChartType = DataVisualization.Charting.SeriesChartType.Line
            _graph.Series(columnNm).XValueMember = _graphDataSet.Tables(0).Columns(0).ColumnName.ToString()
            _graph.Series(columnNm).YValueMembers = columnNm
        Next

        ' Series are looked up by the column-name constants, so a column renamed without its
        ' matching constant breaks these lines.
        _graph.Series(LineA).Color = Color.Red
        _graph.Series(LineA).LegendText = LineA

        ' 冷媒量上限
        _graph.Series(RefMAX).Color = Color.Black
        _graph.Series(RefMAX).BorderWidth = 1
        _graph.Series(RefMAX).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
        _graph.Series(RefMAX).IsVisibleInLegend = False

        ' Value is drawn as a large point, so the one row carrying the system charge shows as a
        ' single marker instead of a line.
        _graph.Series(Value).ChartType = DataVisualization.Charting.SeriesChartType.Point
        _graph.Series(Value).Color = Color.Magenta
        _graph.Series(Value).MarkerStyle = DataVisualization.Charting.MarkerStyle.Circle
        _graph.Series(Value).MarkerSize = 14
        _graph.Series(Value).IsVisibleInLegend = False

        _graph.ChartAreas.Clear()
        _graph.ChartAreas.Add("ChartArea1")

        Dim area As DataVisualization.Charting.Axis = _graph.ChartAreas(0).AxisX
        area.Title = AreaStr
        area.TitleFont = _graph.Font
        area.Minimum = AreaMin
        area.Maximum = AreaMax
        area.Interval = 25
        area.MajorGrid.Enabled = True
        area.MajorGrid.LineColor = System.Drawing.Color.Silver
        area.MinorGrid.Enabled = True
        area.MinorGrid.LineColor = System.Drawing.Color.Gainsboro
        area.LabelStyle.Font = _graph.Font
        Dim refAxis As DataVisualization.Charting.Axis = _graph.ChartAreas(0).AxisY
        refAxis.Title = RefYStr
        refAxis.TitleFont = _graph.Font
        refAxis.Minimum = RefrigerantMin
        ' Temporary value; CreateChart overwrites this maximum after binding data.
        refAxis.Maximum = _refrigerantMax
        refAxis.Interval = 10
        refAxis.MajorGrid.Enabled = True
        refAxis.MajorGrid.LineColor = System.Drawing.Color.Silver
        refAxis.MinorGrid.Enabled = True
        refAxis.MinorGrid.LineColor = System.Drawing.Color.Gainsboro
        refAxis.LabelStyle.Font = _graph.Font

        _graph.Legends.Clear()
        Dim legend1 = _graph.Legends.Add("Legend1")
        ' Legend position values are percentages of the chart size, placing it near the top right.
        legend1.Position.Auto = False
        legend1.Position.Width = 100
        legend1.Position.Height = 10
        legend1.Position.X = 65
        legend1.Position.Y = 8
        legend1.Font = _graph.Font
    End Sub

    ''' <summary>
    ''' チャート作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreateChart()

        ' Graph calls this only when _graph is Nothing, so a new chart shell is built each time.
        If _graph Is Nothing Then
            IntializeChart()
        End If
        _graph.Titles.Clear()
        'グラフの表題
        Dim tmpTitle As String = _roomName + ":R32 冷媒量グラフ"
        _graph.Titles.Add(tmpTitle)
        _graph.Titles(0).Font = _graph.Font
        'グラフに表示されるエリアのMINとMAX
        Dim dispAreaMin As Integer = AreaMin
        Dim dispAreaMax As Integer = AreaMax
        ' For large rooms the window slides so the room's area sits 100 m2 from the right edge
        ' while keeping the default 225 m2 width. Example: area 250 gives a 125 to 350 axis.
        If _area >= AreaMax Then
            dispAreaMax = _area + 100
            dispAreaMin = dispAreaMax - (AreaMax - AreaStep)
        End If
        Dim areaAxis As DataVisualization.Charting.Axis = _graph.ChartAreas(0).AxisX
        'エリアの表示最小値
        areaAxis.Minimum = dispAreaMin
        'エリアの表示最大値
        areaAxis.Maximum = dispAreaMax

        _maxAreaRef = 0D
        '一度クリア
        _graph.DataSource = Nothing

        ' 面積対冷媒量(MAX)
        _graph.DataSource = GetData(dispAreaMin, dispAreaMax)
        ' 冷媒を面積に対しかける数値を影響でるため、グラフの縦幅をかえる
        Dim refMax As Integer = 70
        ' The Y-axis height follows the threshold at the right edge. Cases are tried in order, so
        ' boundary values take the lower band: 60 keeps 70, 80 gives 90, 100 gives 110, and
        ' anything above 120 gives 160.
        Select Case _maxAreaRef
            Case 0 To 60
            Case 60 To 80
                refMax = 90
            Case 80 To 100
                refMax = 110
            Case 100 To 120
                refMax = 130
            Case Else
                refMax = 160
        End Select
        _graph.ChartAreas(0).AxisY.Maximum = refMax
        _graph.Legends(0).Position.Height = 10
        _graph.Legends(0).Position.Y = 2

        ' 判定冷媒量
        _graph.Series(LineA).LegendText = LineA

        ' Binding comes after the axis and series setup so the rows from GetData become points in
        ' the configured series.
        _graph.DataBind()

        ' The annotation routine reads DataSource, so both calls must follow the assignment above.
        AddChartAnnotation(NoMeasures, _graph)

        AddChartAnnotation(SafetyMeasures, _graph)

    End Sub

    ''' <summary>
    ''' 面積ＭＩＮＭＡＸ数値 
    ''' </summary>
    ''' <param name="areaMin2">最小値</param>
    ''' <param name="areaMax2">最大値</param>
    ''' <returns>データセット</returns>
    ''' <remarks></remarks>
    Private Function GetData(ByVal areaMin2 As Integer, ByVal areaMax2 As Integer) As DataSet

        ' Reuses the single table after clearing its old rows, so the returned DataSet is the same
        ' object on every call.
        Dim dtaData As DataTable = _graphDataSet.Tables(0)
        dtaData.Clear()
        ' Clamping matters only for the default window; for a larger room the window starts at
        ' area − 125, a multiple of the step away, so the loop lands on the area itself.
        Dim srcArea As Integer = Math.Min(_area, AreaMax)
        For i As Integer = areaMin2 To areaMax2 Step AreaStep

            Me.AddDataRow(dtaData, i, areaMax2)
            ' An area between two steps gets its own row so the Value point and the threshold at
            ' that exact area are plotted. Example: area 23 gives rows 20, 23, 25.
            If srcArea > i AndAlso srcArea < i + AreaStep Then
                Me.AddDataRow(dtaData, srcArea, areaMax2)
            End If
        Next

        Return _graphDataSet
    End Function

    ''' <summary>
    ''' 注釈
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="targetGraph"></param>
    ''' <remarks></remarks>
    Private Sub AddChartAnnotation(ByVal text As String, ByRef targetGraph As Chart)
        ' Expects DataSource to hold the DataSet assigned in CreateChart.
        Dim chartArea1 As DataVisualization.Charting.ChartArea = targetGraph.ChartAreas(0)
        Dim dsResult As DataSet = CType(targetGraph.DataSource, DataSet)
        For Each row As DataRow In dsResult.Tables(0).Rows
            If _refrigerantMax = CDec(row(RefMAX).ToString()) Then
                Dim result As Decimal = CDec(row(AreaStr).ToString())
                Exit For
            End If
        Next
        ' Tied to the chart's axes, so the anchor and position below are in area and charge units
        ' rather than percentages.
        Dim annotation = New DataVisualization.Charting.CalloutAnnotation() With {
            .Font = New Drawing.Font("Meiryo UI", 10, Drawing.FontStyle.Regular),
            .ForeColor = Color.Black,
            .Alignment = ContentAlignment.BottomCenter,
            .BackColor = Color.Transparent,
            .ShadowColor = Color.Transparent,
            .LineDashStyle = DataVisualization.Charting.ChartDashStyle.NotSet,
            .IsSizeAlwaysRelative = False,
            .AxisX = chartArea1.AxisX,
            .AxisY = chartArea1.AxisY,
            .Text = text
        }

        ' The no-measures label is anchored at the bottom-right corner of the plot; any other text
        ' is placed near the top left, 5 units inside the axis limits.
        If (text = NoMeasures) Then
            annotation.Name = "ca1"
            annotation.AnchorAlignment = ContentAlignment.TopRight
            annotation.AnchorX = chartArea1.AxisX.Maximum
            annotation.AnchorY = 0D
        Else
            annotation.Name = "ca2"
            annotation.X = (chartArea1.AxisX.Minimum + 5D)
            annotation.Y = (chartArea1.AxisY.Maximum - 5D)
        End If
        targetGraph.Annotations.Add(annotation)
    End Sub

    ''' <summary>
    ''' Adds one chart row for the given area: the fixed limit, the threshold charge and, only at
    ''' the room's own area, the system charge; on other rows Value is left unset.
    ''' </summary>
    Private Sub AddDataRow(ByVal dt As DataTable, ByVal area As Decimal, ByVal maxArea As Decimal)
        Dim row = dt.NewRow()
        Dim iArea = Me._area

        ' AreaMin, AreaMax
        row(0) = area

        ' RefMAX
        row(1) = _maxRefrigerant

        ' LineA
        Dim calcVal As Decimal = 0
        ' The threshold uses the lowest-floor coefficient for lowest rooms, otherwise the common
        ' one. Example: 0.0767 × 40 m2 × 2.5 = 7.67.
        If _lowest Then
            '** common area, low
            Dim commonPipingHP = 0.307D

            If FixedDatas.DefaultValues.ContainsKey(168) Then
                commonPipingHP = FixedDatas.DefaultValues.Item(168).Value
            End If

            calcVal = commonPipingHP * area * _height
        Else
            Dim commonVAL = 0.0767D
            If FixedDatas.DefaultValues.ContainsKey(169) Then
                commonVAL = FixedDatas.DefaultValues.Item(169).Value
            End If

            calcVal = commonVAL * area * _height

        End If
        row(2) = calcVal

        ' Value
        If iArea = area Then
            ' The integer room area is compared with this row's area, so a match happens only on
            ' the exact row, including the extra row GetData inserts.
            row(3) = _tsRefrigerant
        End If

        ' 最大面積の値取得
        If area = maxArea Then
            ' The loop's last value equals maxArea, so this records the right-edge threshold used
            ' for the Y-axis scale.
            _maxAreaRef = calcVal
        End If

        dt.Rows.Add(row)

    End Sub

#Region "静的関数"

    ''' <summary>
    ''' システムの遮断弁で能力不足の場合、1台目がSVAで遮断弁能力を超えていれば 2台目以降全てSVA。
    ''' </summary>
    ''' <param name="ts">複数の対象システム</param>
    ''' <remarks></remarks>
    Public Shared Sub Calc_SV(ByVal ts As TubingSystem)

        ' Checks every shutoff valve: whether the system's outdoor unit reaches the largest valve
        ' capacity, whether a valve feeds more indoor units than its limit, and whether
        ' refrigerant behind a valve exceeds the per-volume limit. Findings become Critical errors
        ' after the loop. Keys 171 and 172 supply the base charge and the per-volume limit.
        Dim CommonSVValue = 0.82D
        If FixedDatas.DefaultValues.ContainsKey(171) Then
            CommonSVValue = FixedDatas.DefaultValues.Item(171).Value
        End If
        Dim CommonSVValueHP = 0.153D
        If FixedDatas.DefaultValues.ContainsKey(172) Then
            CommonSVValueHP = FixedDatas.DefaultValues.Item(172).Value
        End If
        Dim sv As ShutoffValve = Nothing
        Dim cnt As Integer = 0
        Dim svMaxList As New SortedList(Of Integer, Object())
        ' Any piping factor other than HP is treated as kW, which selects the valve masters and
        ' the capacity fields compared below.
        Dim isKW As Boolean = ts.PipingFactor <> GlobalModule.PipingFactors.HP
        Dim bou As FixedOutdoorUnit = Nothing     '「SVアダプターMAXの冷媒量を超える室外機番号」
        Dim shv As ShutoffValve = Nothing

        For Each sv1 In ts.ShutoffValves
            Dim tb As Tube = Nothing
            If sv1.InItems IsNot Nothing AndAlso sv1.InItems.Count > 0 Then
                tb = TryCast(sv1.InItems(0), Tube)
            End If
            ' Only valves fed directly from a main tube take part in the capacity check.
            If tb IsNot Nothing AndAlso tb.IsMainTube Then
                Dim fsvList = FixedDatas.ShutoffValves.Where(Function(item)
                                                                 If Not item.HideFlag AndAlso item.DivisionKeys.Contains(ts.SystemDivision.Key) AndAlso
                                                                    item.IskW = isKW Then
                                                                     Return True
                                                                 Else
                                                                     Return False
                                                                 End If
                                                             End Function)

                If fsvList.Count > 0 Then
                    If isKW = True Then
                        ' When the system's outdoor unit reaches the largest valve capacity, the
                        ' biggest visible outdoor unit below that capacity is kept for the
                        ' message; a later matching valve replaces an earlier one.
                        Dim maxCoolCap As Decimal = fsvList.Max(Function(fsv) fsv.CoolCapacity)

                        '１台目がチェック対象の遮断弁であれば（冷房標準能力以下）
                        If ts.GetSystemOuMaster.CoolCapacity >= maxCoolCap Then

                            Dim foulist = From ou In FixedDatas.OutdoorUnits
                                          Where Not ou.HideFlag AndAlso ou.DivisionKey = ts.SystemDivision.Key AndAlso ou.CoolCapacity < maxCoolCap
                                          Select ou
                            bou = foulist.OrderByDescending(Function(fou) fou.CoolCapacity).FirstOrDefault()
                            shv = sv1
                        End If
                    Else
                        ' The HP path compares capacity codes but still picks the suggested unit
                        ' by cooling capacity.
                        Dim maxCoolCap As Decimal = fsvList.Max(Function(fsv) fsv.CapacityHP)

                        '１台目がチェック対象の遮断弁であれば（冷房標準能力以下）
                        If ts.GetSystemOuMaster.CapacityCode >= maxCoolCap Then

                            Dim foulist = From ou In FixedDatas.OutdoorUnits
                                          Where Not ou.HideFlag AndAlso ou.DivisionKey = ts.SystemDivision.Key AndAlso ou.CapacityCode < maxCoolCap
                                          Select ou
                            bou = foulist.OrderByDescending(Function(fou) fou.CoolCapacity).FirstOrDefault()
                            shv = sv1
                        End If
                    End If

                End If
            End If
            ' The number of downstream indoor units decides the branch: above the valve's limit
            ' the valve is only counted, otherwise the refrigerant of rooms behind it is
            ' evaluated.
            Dim list = ts.Connection.GetBottomConnectedIndoorUnits(sv1, Nothing)

            ' 室内機がMax以上か、Max処理
            If sv1.Master IsNot Nothing AndAlso sv1.Master.MaxIUcount <> 0 AndAlso list.Count > sv1.Master.MaxIUcount Then
                ' Valves are grouped by their limit; the first valve with a given limit is kept
                ' for the error and later ones only raise the count, so one error is reported per
                ' distinct limit.
                If svMaxList.Keys.Contains(sv1.Master.MaxIUcount) = False Then

                    svMaxList.Add(sv1.Master.MaxIUcount, {sv1, 1})

                Else
                    svMaxList(sv1.Master.MaxIUcount)(1) = svMaxList(sv1.Master.MaxIUcount)(1) + 1
                End If
            Else
                ' Max処理しない時、配下の室の冷媒を計算する。
                ' まずR32冷媒量に下流側安全装置が必要かチェックする、必要なら冷媒量を設定する。
                If sv1.Room IsNot Nothing Then
                    If sv1.Room.R32InformationJP IsNot Nothing Then
                        Dim refVol As Decimal = 0D
                        Dim refText As String = "－"
                        ' Example: a room volume of 50 gives 0.153 × 50 = 7.65, shown as "<=
                        ' 7.65"; a zero volume leaves 0 and "－".
                        If sv1.Room.Volume > 0 Then
                            refVol = CommonSVValueHP * sv1.Room.Volume

                            refText = "<= " & refVol.ToString("#.00")
                        End If

                        sv1.Room.R32InformationJP.SVDownstreamSafeVol = refVol
                        sv1.Room.R32InformationJP.SVDownstreamSafeText = refText
                    End If
                End If


                Dim ServiceValveRooms As New SortedList(Of Integer, Decimal)
                ' The valve's own room enters with no unit charge unless it is AreaA; downstream
                ' indoor units add their R32mREL only to AreaB rooms, summed per room key, so
                ' several units in one room share one entry.
                If sv1.Room IsNot Nothing AndAlso sv1.Room.R32InformationJP IsNot Nothing AndAlso sv1.Room.R32InformationJP.AreaState <> GlobalModule.R32GraphAreas.AreaA Then
                    ServiceValveRooms.Add(sv1.Room.Key, Decimal.Zero)
                End If

                For Each entry In list
                    '統合した時、同室から接続されていれば計算対象としない
                    If entry.Master(False) IsNot Nothing Then
                        If entry.Room IsNot Nothing AndAlso entry.Room.R32InformationJP.AreaState = GlobalModule.R32GraphAreas.AreaB Then
                            If ServiceValveRooms.Keys.Contains(entry.Room.Key) = False Then
                                ServiceValveRooms.Add(entry.Room.Key, Decimal.Zero)
                            End If
                            ServiceValveRooms(entry.Room.Key) += entry.Master(False).R32mREL
                        End If
                    End If
                Next


                ' 接続されている配管の冷媒量を計算、室の面積と合計R32mRELをCommonSVValue関し、
                ' 判定冷媒量を越えた数をカウントする。
                Dim tbList As New List(Of Tube)
                ' Refrigerant in downstream tubes is added to every room alike: the coefficient of
                ' the first liquid-diameter match times the tube length; a tube without a match
                ' adds nothing.
                ts.Connection.GetBottomConnectedTubes(sv1, tbList, Nothing)

                Dim otherRefrigerant As Decimal = 0

                For Each connectedTube In tbList
                    Dim pipingRefAdditionalList = FixedDatas.Piping_AdditionalRefs.Where(Function(pd)
                                                                                             Return pd.Value.Diameter = connectedTube.GetPipeSize().Liquid
                                                                                         End Function)

                    If pipingRefAdditionalList.Any() Then
                        otherRefrigerant += pipingRefAdditionalList.First().Value.R32Coef * connectedTube.Length
                    End If
                Next

                ' Each room's total is the base charge plus its units plus the tubes, divided by
                ' room volume. Example: 0.82 + 1.2 + 0.5 = 2.52 over 50 gives 0.0504, below 0.153,
                ' so nothing is counted. A zero volume skips the division and compares the raw
                ' total.
                For Each refSetting In ServiceValveRooms
                    Dim a_rm = ts.Rooms(refSetting.Key)
                    Dim totalArea As Decimal = a_rm.Area * a_rm.Height
                    Dim totalRef = CommonSVValue + refSetting.Value + otherRefrigerant


                    If totalArea <> 0 Then
                        totalRef = totalRef / totalArea
                    End If


                    If totalRef > CommonSVValueHP Then
                        cnt = cnt + 1

                        ' Only the first offending valve is attached to the single error raised
                        ' for the count.
                        If sv Is Nothing Then
                            sv = sv1
                        End If
                    End If
                Next

            End If
        Next

        ' The capacity error carries the suggested unit's capacity plus a unit label, substituted
        ' for $1 in the sub-message.
        If shv IsNot Nothing AndAlso bou IsNot Nothing Then
            Dim errMsg As String
            Dim errSubMsg As String
            Dim errMsg2 As String
            If isKW Then
                errMsg = ResourceUtility.GetInstance().GetString("D0063M0513")
                errSubMsg = ResourceUtility.GetInstance().GetString("D0063M0514")
                errMsg2 = bou.CoolCapacity & ResourceUtility.GetInstance().GetString("D0001F0254")
            Else
                errMsg = ResourceUtility.GetInstance().GetString("D0063M0515")
                errSubMsg = ResourceUtility.GetInstance().GetString("D0063M0516")
                errMsg2 = bou.CapacityCode & ResourceUtility.GetInstance().GetString("D0014F0033")
            End If


            ts.ErrorLists.Add(
                ErrorListTypeKeys.SystemError,
                errMsg,
                ErrorLevelKeys.Critical,
                shv).SubMessage = ReplaceErrorText(errSubMsg, errMsg2)
        End If

        If svMaxList.Any Then
            Dim errMsg = ResourceUtility.GetInstance().GetString("D0063M0504")
            Dim errSubMsg = ResourceUtility.GetInstance().GetString("D0063M0505")

            ' SortedList enumerates by ascending limit; $1 is the limit and $2 the number of
            ' valves exceeding it.
            For Each entry As KeyValuePair(Of Integer, Object()) In svMaxList
                Dim errListItem = ts.ErrorLists.Add(
                                        ErrorListTypeKeys.SystemError,
                                        errMsg,
                                        ErrorLevelKeys.Critical,
                                        entry.Value(0)
                                        )
                errListItem.SubMessage = ReplaceErrorText(errSubMsg, entry.Key.ToString(), entry.Value(1).ToString())
            Next
        End If

        ' All per-room overruns collapse into one error, whatever the count.
        If cnt > 0 Then
            Dim errorMessage = ResourceUtility.GetInstance().GetString("D0063M0504")
            Dim listItem = ts.ErrorLists.Add(
                    ErrorListTypeKeys.SystemError,
                    errorMessage,
                    ErrorLevelKeys.Critical,
                    sv
                    )

            Dim errSubMessage = ResourceUtility.GetInstance().GetString("D0063M0506")

            listItem.SubMessage = errSubMessage
        End If

    End Sub
    ''' <summary>
    ''' BF室と壁付設置の室「それ以外」をカウント、該当室１つ以上 が対象。
    ''' その合計機種最大冷媒量のものが対象、単位は（kg）
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <remarks></remarks>
    Public Shared Sub UgFloorCheck(ByVal ts As TubingSystem)
        ' Collects lowest-floor rooms by floor, skipping rooms that have both a leak detector
        ' interface and ventilation. It then sums the volume of every collected room on floors
        ' where none of them holds an indoor unit. The largest R32 charge among the systems in the
        ' owner collection is divided by that volume and compared with key 168, and a Warning
        ' lists the room names.
        Dim maxAreaRoomName As String = ""
        Dim maxArea = 0.0D
        Dim floorRooms As New SortedDictionary(Of Integer, List(Of Room))
        For Each a_rm In ts.Rooms

            If a_rm.LowestCheck Then
                '換気の有無確認
                '検知機有で換気有の室は冷媒量計算から省く
                If ts.LeakDetectorIFs.Any(Function(ldi) ldi.RoomKey = a_rm.Key) AndAlso a_rm.Ventilation Then
                    Continue For
                End If

                ' Rooms without a floor are grouped together under -1.
                Dim floorNo = -1
                If a_rm.Floor IsNot Nothing Then
                    floorNo = a_rm.Floor.Key
                End If
                If floorRooms.ContainsKey(floorNo) = False Then
                    floorRooms.Add(floorNo, New List(Of Room))
                End If
                floorRooms(floorNo).Add(a_rm)
            End If
        Next

        Dim UnitSetRomm As New List(Of Integer)
        '室内機が設置された階をチェック
        For Each flRoom In floorRooms

            For Each a_rm In flRoom.Value
                ' A floor is marked by the first collected room holding an indoor unit of this
                ' system; rooms skipped above cannot mark it.
                If ts.IndoorUnits.Where(Function(iu) iu.RoomKey = a_rm.Key).Any Then

                    UnitSetRomm.Add(flRoom.Key)

                    Exit For
                End If
            Next

        Next
        '該当階で室内機が設置されていない場所の室をチェック
        For Each flRoom In floorRooms
            If UnitSetRomm.Contains(flRoom.Key) = False Then
                For Each a_rm In flRoom.Value
                    '該当室を記録
                    If maxAreaRoomName = "" Then
                        maxAreaRoomName = a_rm.RoomName
                    Else
                        maxAreaRoomName = maxAreaRoomName & ", " & a_rm.RoomName
                    End If

                    ' Example: rooms of 20 m2 × 2.5 and 30 m2 × 2.5 add up to 125.
                    maxArea = maxArea + a_rm.Area * a_rm.Height
                Next
            End If
        Next

        ' With no volume to check nothing is compared, which also keeps the division below away
        ' from zero.
        If maxArea <> 0 Then
            Dim maxRefrigerant = 0.0D
            For Each a_sys In ts.OwnerCollection
                If a_sys.isR32VRF Then

                    maxRefrigerant = Math.Max(maxRefrigerant, a_sys.AdditionalChargeAmount(True))
                End If
            Next

            Dim maxRefrigerantVal As Decimal = 0.307D
            If FixedDatas.DefaultValues.ContainsKey(168) Then
                maxRefrigerantVal = FixedDatas.DefaultValues.Item(168).Value
            End If

            ' Example: 40 kg over 125 gives 0.32, above 0.307, so the warning is raised.
            If (maxRefrigerant / maxArea > maxRefrigerantVal) Then

                Dim errorMessage As String = ResourceUtility.GetInstance().GetString("D0063M0507")
                Dim errorListItem = ts.ErrorLists.Add(
                    ErrorListTypeKeys.SystemError,
                    errorMessage,
                    ErrorLevelKeys.Warning,
                    Nothing)

                Dim errSubMsg As String = ResourceUtility.GetInstance().GetString("D0063M0508")

                errorListItem.SubMessage = ReplaceErrorText(errSubMsg, maxAreaRoomName)
            End If

        End If

    End Sub

    ''' <summary>
    ''' 室外機の設置位置による冷媒量チェック
    ''' </summary>
    ''' <param name="ts">システム</param>
    ''' <remarks></remarks>
    Public Shared Sub CheckOutdoorPosition(ByVal ts As TubingSystem)
        ' Only the Typical outdoor unit's install position is judged: confined spaces and machine
        ' rooms always warn, semi-basements warn only when charge per install area exceeds the
        ' limit, and other positions are not checked.
        If ts.OutdoorUnits.Any() = False Then
            Return
        End If

        Dim position As GlobalModule.OuInstallPositions = ts.OutdoorUnits.Typical.InstallPosition
        Select Case position
            Case GlobalModule.OuInstallPositions.SemiBasement
                '半地下設置
                If ts.OutdoorUnits.Typical.InstallArea = 0 Then

                Else
                    ' Reached only with a nonzero install area, so the division below is defined;
                    ' a zero area skips the check.
                    Dim commonValuePitch = 0.153D
                    If FixedDatas.DefaultValues.ContainsKey(170) Then
                        commonValuePitch = FixedDatas.DefaultValues.Item(170).Value
                    End If

                    '設置面積当たり冷媒量
                    Dim refrigerantPerArea = CDec(ts.AdditionalChargeAmount(True)) / CDec(ts.OutdoorUnits.Typical.InstallArea)
                    Dim ouMaster = ts.GetSystemOuMaster()
                    Dim refMaxArea As Decimal = 0D
                    Dim _filteredOuPropertyList As IEnumerable(Of FixedOutdoorUnitProperty2) =
                        (From pp In FixedDatas.OutdoorUnitProperties2
                         Where pp.OutdoorUnitKey = ouMaster.Key)

                    '室外機高さ取得(G列)
                    If _filteredOuPropertyList.Any Then
                        ' The allowed per-area charge scales with 0.8 of the unit height from the
                        ' first property row; with no row refMaxArea stays 0 and any positive
                        ' charge warns. Example: 1.8 × 0.8 = 1.44, so the limit is 0.153 × 1.44 ≈
                        ' 0.22; 30 kg over 10 m2 gives 3, which warns.
                        refMaxArea = CDec(_filteredOuPropertyList.FirstOrDefault().UnitHeightDecimal * 0.8)
                    End If
                    If refrigerantPerArea > commonValuePitch * refMaxArea Then
                        Dim errorMessage As String = ResourceUtility.GetInstance().GetString("D0063M0509")
                        Dim errorListItem = ts.ErrorLists.Add(
                            ErrorListTypeKeys.SystemError,
                            errorMessage,
                            ErrorLevelKeys.Warning,
                            Nothing
                            )

                        Dim errorSubMessage As String = ResourceUtility.GetInstance().GetString("D0063M0510")

                        errorListItem.SubMessage = errorSubMessage
                    End If
                End If
            Case GlobalModule.OuInstallPositions.ConfinedSpace
                '遮断された区画空間の場合冷媒量チェックメッセージ出力
                Dim errorMessage As String = ResourceUtility.GetInstance().GetString("D0063M0509")
                ' Confined spaces and machine rooms share the main message and differ only in the
                ' sub-message.
                Dim errorListItem = ts.ErrorLists.Add(
                    ErrorListTypeKeys.SystemError,
                    errorMessage,
                    ErrorLevelKeys.Warning,
                    Nothing
                    )

                Dim errorSubMessage As String = ResourceUtility.GetInstance().GetString("D0063M0511")

                errorListItem.SubMessage = errorSubMessage

            Case GlobalModule.OuInstallPositions.MachineRoom

                Dim errorMessage As String = ResourceUtility.GetInstance().GetString("D0063M0509")
                Dim errorListItem = ts.ErrorLists.Add(
                    ErrorListTypeKeys.SystemError,
                    errorMessage,
                    ErrorLevelKeys.Warning,
                    Nothing
                    )

                Dim errorSubMessage As String = ResourceUtility.GetInstance().GetString("D0063M0512")

                errorListItem.SubMessage = errorSubMessage

        End Select
    End Sub
    ''' <summary>
    ''' 文言によって値を入れるメソッド
    ''' </summary>
    ''' <param name="Base">もとの文字列</param>
    ''' <param name="fact1">置き換え文字1</param>
    ''' <param name="fact2">置き換え文字2</param>
    ''' <param name="fact3">置き換え文字3</param>
    ''' <returns>$1,$2,$3をそれぞれ置き換えた文字列</returns>
    ''' <remarks></remarks>
    Private Shared Function ReplaceErrorText(ByVal Base As String,
                                             ByVal fact1 As String,
                                             Optional ByVal fact2 As String = "",
                                             Optional ByVal fact3 As String = "") As String

        ' Each placeholder is replaced only when its argument is non-empty, so an unused $2 or $3
        ' stays in the text; a null or empty Base comes back unchanged. Example: "$1 over limit"
        ' with "Room A" gives "Room A over limit".
        Dim result As String = Base
        If result IsNot Nothing AndAlso result.Length > 0 Then
            If fact1.Length > 0 Then
                result = result.Replace("$1", fact1)
            End If
            If fact2.Length > 0 Then
                result = result.Replace("$2", fact2)
            End If
            If fact3.Length > 0 Then
                result = result.Replace("$3", fact3)
            End If
        End If
        Return result
    End Function
#End Region

End Class
