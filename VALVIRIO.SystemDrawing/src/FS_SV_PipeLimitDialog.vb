' Shows a dialog that charts, for the indoor units connected below one flow selector or shutoff
' valve, the pipe-length limit against installation area for each room. The constructor picks the
' device and sets the Y-axis ceiling and grid step. It then calls MakeCharts, which gathers the
' rooms, the summed capacity and the smallest coefficient. For each room, MakeCharts builds a
' table with MakeData and binds it to a new chart on its own tab. MakeChartAnnotation then adds
' two callouts. MakeData sets _maxArea, and the X axis and the permitted callout read it
' afterwards, so it must run first for each room.
Imports System.Windows.Forms.DataVisualization.Charting
Imports VALVIRIO.SystemDrawing.Model


''' <summary>
'''管長上限ダイアログクラス
''' </summary>
Partial Public Class FS_SV_PipeLimitDialog
    Inherits DialogBase

#Region " Constructors "

    ''' <summary>
    ''' Every early exit below leaves the dialog without charts. Exits before the tab pages are
    ''' cleared keep the designer's page, and later exits leave no pages at all.
    ''' </summary>
    Public Sub New(ByVal root As Model.IDialogArgs, ByVal unit As Object)
        MyBase.New(root)

        Me.InitializeComponent()

        '多言語
        Me.Text = getString("D0001F1535") '判定
        Me._quitButton.Text = getString("D0001F0020") '閉じる

        '各オブジェクト
        '風量選択が絡む機器　'変能弁　以外のオブジェクトは来ないはず
        Dim objType As Model.ObjectTypeKeys = GlobalModule.GetObjectType(unit)
        ' Only these two object types set _fs or _sv. Any other type leaves _ts as Nothing, so the
        ' constructor stops at the next check.
        Select Case objType
            Case Model.ObjectTypeKeys.電磁弁
                Me._fs = CType(unit, Model.FlowSelector)
                Me._ts = Me._fs.OwnerCollection.TubingSystem
            Case Model.ObjectTypeKeys.シャットオフバルブ
                Me._sv = CType(unit, Model.ShutoffValve)
                Me._ts = Me._sv.OwnerCollection.TubingSystem
        End Select

        'エラー皆無
        If Me._ts Is Nothing Then Exit Sub

        ' Cleared so that MakeCharts can add one tab per room, with the same index it uses for
        ' that room's chart.
        Me._mainTabControl.TabPages.Clear()

        'IDUのリスト　生成する為に事前に取得
        Me._iuList = Me._ts.Connection.GetBottomConnectedIndoorUnits(unit, Nothing)

        'IDU無し
        If Me._iuList.Any = False Then Exit Sub

        'Pd設置条件（外気処理）を満たしているか (UC0064)
        Dim outdoorUnit As Model.FixedOutdoorUnit = Me._ts.GetSystemOuMaster()
        If outdoorUnit Is Nothing Then Exit Sub
        ' When a flow selector has no master, _maxLimit stays 0 and the guard further down skips
        ' chart creation.
        Dim IsPD As Boolean = False

        If Me._fs IsNot Nothing Then
            If Me._fs.Master IsNot Nothing Then
                If Me._fs.Master.IsMulti Then
                    IsPD = True

                    ' A BranchCount of 4 gives a ceiling of 120. Any other multi-branch count
                    ' gives 180, with 20-unit steps on the Y axis.
                    If Me._fs.Master.BranchCount = 4 Then '3分岐
                        Me._maxLimit = 120
                    Else '5分岐
                        Me._maxLimit = 180
                    End If
                    _axisYInterval = 20
                Else
                    Me._maxLimit = 50
                    _axisYInterval = 10
                End If
            End If
        ElseIf Me._sv IsNot Nothing Then

            ' The match ignores case. A value of 300 also switches the side-flow flag that
            ' MakeData passes to CalcR32DlLimitLength, through the test _maxLimit = 300.
            If outdoorUnit.PropertyImageName.ToLower.Contains("side") Then
                Me._maxLimit = 300
            Else
                Me._maxLimit = 500
            End If
            _axisYInterval = 50
        End If

        ' Reached with 0 only on the flow-selector path where Master is Nothing.
        If Me._maxLimit = 0 Then Exit Sub

        'グラフ作成
        Me.MakeCharts(IsPD)

    End Sub

#End Region

#Region " Members "

    ''' <summary>
    ''' 風量選択
    ''' </summary>
    ''' <remarks></remarks>
    Private _fs As Model.FlowSelector = Nothing
    ''' <summary>
    ''' 変能弁
    ''' </summary>
    ''' <remarks></remarks>
    Private _sv As Model.ShutoffValve = Nothing


    ''' <summary>
    ''' 室外機
    ''' </summary>
    ''' <remarks></remarks>
    Private _ts As Model.TubingSystem = Nothing

    ''' <summary>
    ''' IDUのリスト
    ''' </summary>
    ''' <remarks></remarks>
    Private _iuList As Generic.List(Of Model.IndoorUnit)

    ''' <summary>
    ''' Y軸上限
    ''' </summary>
    ''' <remarks></remarks>
    Private _maxLimit As Integer = 0

    ''' <summary>
    ''' X軸上限
    ''' </summary>
    ''' <remarks></remarks>
    Private _maxArea As Integer = 0

    ''' <summary>
    ''' Y軸インターバル
    ''' </summary>
    ''' <remarks></remarks>
    Private _axisYInterval As Integer = 0

#End Region

#Region " Methods "

    ''' <summary>
    ''' 部屋毎にグラフ作成
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeCharts(ByVal isPD As Boolean)

        ' Total capacity and tube length are taken once for the whole device and shared by every
        ' room's chart. Only the room area and the Length point change from room to room.
        Dim totalHP As Decimal = 0
        Dim totalLength As Decimal = 0

        'Pd間のサービスバルブ以外の機器
        Dim excludeIduList As New Dictionary(Of Integer, Decimal)
        Dim excludetotalLength As Decimal = 0

        ' Starts high so that Math.Min inside the loop keeps the smallest coefficient among the
        ' qualifying units. If no unit gets past the two Continue checks, it stays 999.
        Dim iduR32mRELCode As Decimal = 999

        Dim textTitle As String = ""

        If Me._fs IsNot Nothing Then

            totalHP = CType(Me._ts.Connection.GetBottomConnectedIndoorUnitsCapacity(Me._fs, GlobalModule.CapacityKinds.Code, GlobalModule.CoolHeatKeys.Cool, Nothing), Decimal)

            totalLength = CType(Me._ts.Connection.GetBottomConnectedTubeLength(Me._fs, False, Nothing, Nothing), Decimal)

        ElseIf Me._sv IsNot Nothing Then

            totalHP = CType(Me._ts.Connection.GetBottomConnectedIndoorUnitsCapacity(Me._sv, GlobalModule.CapacityKinds.Code, GlobalModule.CoolHeatKeys.Cool, Nothing), Decimal)

            totalLength = CType(Me._ts.Connection.GetBottomConnectedTubeLength(Me._sv, False, Nothing, Nothing), Decimal)
        End If

        'Room
        Dim roomList As New Generic.List(Of Model.Room)
        Dim iduKeepList As New List(Of RoomHorsepowerCalculation)

        ' Sorting by RoomKey means rooms, and so tabs, appear in key order. Each room is added
        ' once, at its first unit.
        For Each iu As Model.IndoorUnit In Me._iuList.OrderBy(Function(x) x.RoomKey)

            If iu.Room Is Nothing Then Continue For
            If iu.MasterDivision Is Nothing Then Continue For

            ' Only units with a master contribute capacity to their room's HP sum. Units without
            ' one still add their room and coefficient.
            If iu.Master(False) IsNot Nothing Then
                Dim rhc As New RoomHorsepowerCalculation

                rhc.roomKey = iu.RoomKey
                rhc.masterCapacityCode = CType(iu.Master(False).CapacityCode, Decimal)

                iduKeepList.Add(rhc)
            End If

            If roomList.Contains(iu.Room) = False Then
                roomList.Add(iu.Room)
            End If

            'R32
            If isPD = False Then
                ' Once any room has this safety level, isPD stays True for the rest of the loop
                ' and for every room's table, not only that room's.
                If iu.Room.R32Safety = GlobalModule.R32SafetyMeasurements.SizeTwo Then
                    isPD = True
                End If
            End If

            '冷媒
            Dim coef As Decimal = iu.MasterDivision.R32Coef

            '部屋容量チェック
            If iu.Room.Volume > 0 AndAlso iu.Room.Area > 0 AndAlso iu.Room.Volume / iu.Room.Area > iu.MasterDivision.R32CoefGG104 Then
                ' When the room's volume divided by its area is larger than R32CoefGG104, that
                ' value replaces R32Coef as the unit's coefficient.
                coef = iu.MasterDivision.R32CoefGG104
            End If

            'R32 超えないキーとIDU能力キー
            iduR32mRELCode = Math.Min(iduR32mRELCode, coef)

        Next

        'イメージ作成
        For i As Integer = 0 To roomList.Count - 1

            'タブページ追加
            Me._mainTabControl.TabPages.Add(roomList(i).RoomName)

            'チャートコントロール作成
            Dim chart As New DataVisualization.Charting.Chart
            ' Names use the loop index, for example chart_0 for the first room. This index matches
            ' the tab page added just above.
            chart.Name = String.Concat("chart_", i.ToString)
            chart.Text = String.Concat("chart_", i.ToString)
            chart.Dock = DockStyle.Fill
            chart.Location = New System.Drawing.Point(3, 3)
            chart.Size = New System.Drawing.Size(670, 331)
            ' Each room gets a new chart. The designer's _chart sat on TabPage1, which was cleared
            ' above.
            ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart has no titles and takes no
            ' area or series; the room's table is still worked out and bound (DataSource), the drawing
            ' stops at the first series. The title is added as New Title(text), as Titles.Add(text)
            ' does: Mono's TitleCollection lacks Add(String), and a call to it would keep the whole
            ' method from running.
            If Not GlobalModule.ChartCannotDraw Then chart.ChartAreas.Add(New System.Windows.Forms.DataVisualization.Charting.ChartArea)

            ' Exiting here leaves the current tab without a chart and creates no tabs for later
            ' rooms.
            If iduR32mRELCode = 0 OrElse roomList.Count = 0 Then Exit For 'IDUキー無し

            '部屋容量チェック
            Dim roomKey As Integer = roomList(i).Key

            Dim hp As Decimal = 0

            If iduKeepList.Count > 0 Then
                ' Sums the capacity codes of the units whose RoomKey equals this room's Key.
                ' Example: two units with 2.5 and 1.5 give 4, shown in the title as "Room - 4HP".
                hp = iduKeepList.Where(Function(r) r.roomKey = roomKey).Sum(Function(s) s.masterCapacityCode)
            End If

            'グラフタイトル
            textTitle = String.Concat(roomList(i).RoomName.ToString, " - ", hp.ToString, "HP")
            If Not GlobalModule.ChartCannotDraw Then chart.Titles().Add(New DataVisualization.Charting.Title(textTitle))

            'IDU Area Height取得
            Dim iduArea As Decimal = Math.Round(roomList(i).Area, 0, MidpointRounding.AwayFromZero)
            ' The area rounded just above is a whole number, because MakeData compares it with
            ' integer area steps. For example, 23.5 m2 becomes 24.
            Dim iduHeight As Decimal = roomList(i).Height

            Dim _pipelength As Decimal = 0

            ' Arguments go to MakeData by position. iduHeight, _pipelength and excludetotalLength
            ' land in roomHeight, iduR32mREL and pipeR32Coef, while totalLength, passed last,
            ' becomes pipelength and is plotted as the room's point.
            If excludeIduList.ContainsKey(roomList(i).Key) Then
                _pipelength = excludeIduList(roomList(i).Key)
            End If

            'IDUの設置可能である面積　データテーブル作成
            Dim ds As DataSet = Me.MakeData(iduArea, totalHP, iduR32mRELCode, isPD, iduHeight, _pipelength, excludetotalLength, totalLength)

            'データバインド
            chart.DataSource = ds

            ' The exception filter catches NotImplementedException only when ChartCannotDraw is
            ' True. Otherwise the exception propagates, and the chart is never added to its tab.
            Try
            'Series作成
            For j As Integer = 1 To ds.Tables(0).Columns.Count - 1

                'Series名
                Dim seriesName As String = ds.Tables(0).Columns(j).ColumnName

                'Series追加
                chart.Series.Add(seriesName)

                'Seriesのプロパティ設定
                chart.Series(seriesName).ChartType = DataVisualization.Charting.SeriesChartType.Line     '線を表示
                ' Every series takes its X values from the Area column, so the three series share
                ' one set of X positions.
                chart.Series(seriesName).XValueMember = ds.Tables(0).Columns(0).ColumnName.ToString      'X軸にカラム名を表示
                chart.Series(seriesName).YValueMembers = seriesName                                      'Y軸にカラム値を表示

            Next

            'ゼロ線色指定
            chart.Series("Zero").Color = Color.Red
            ' Series names come from the column names set by MakeData, so renaming a column there
            ' breaks these lookups.
            chart.Series("Zero").BorderWidth = 2

            'Limit色指定
            chart.Series("Limit").Color = Color.Blue
            chart.Series("Limit").BorderWidth = 2

            ' Only the row at the room's own area has a Length value, so this series is drawn as a
            ' single marker rather than a line.
            chart.Series("Length").ChartType = DataVisualization.Charting.SeriesChartType.Point      '点を表示
            chart.Series("Length").Color = Color.Magenta                 '点の色マゼンダ
            chart.Series("Length").MarkerStyle = DataVisualization.Charting.MarkerStyle.Circle   '点のスタイル丸
            chart.Series("Length").MarkerSize = 10                       '点のサイズデフォルト5
            chart.Series("Length").IsVisibleInLegend = False             'レジェンドから除外

            '軸
            chart.ChartAreas(0).AxisX.Title = getString("D0001F1537")         '設置面積(m2)
            chart.ChartAreas(0).AxisX.Minimum = 0
            ' _maxArea was just set by MakeData for this room, so each chart's X range ends one
            ' step past its last table row.
            chart.ChartAreas(0).AxisX.Maximum = _maxArea
            chart.ChartAreas(0).AxisX.Interval = 20

            chart.ChartAreas(0).AxisX.MajorGrid.Enabled = True
            chart.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.Silver
            chart.ChartAreas(0).AxisX.MinorGrid.Enabled = True
            chart.ChartAreas(0).AxisX.MinorGrid.LineColor = Color.Gainsboro

            chart.ChartAreas(0).AxisY.Title = getString("D0001F1536")         '管長(m)
            chart.ChartAreas(0).AxisY.Minimum = 0
            ' One extra interval of headroom leaves room above the limit line for the "not
            ' permitted" callout. For example, a ceiling of 120 with a step of 20 gives an axis
            ' maximum of 140.
            chart.ChartAreas(0).AxisY.Maximum = _maxLimit + _axisYInterval
            chart.ChartAreas(0).AxisY.Interval = _axisYInterval

            chart.ChartAreas(0).AxisY.MajorGrid.Enabled = True
            chart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Silver

            ' Minor Y grid lines are drawn only for the flow-selector ceilings of 50, 120 and 180,
            ' not for 300 or 500.
            If _maxLimit < 300 Then
                chart.ChartAreas(0).AxisY.MinorGrid.Enabled = True
                chart.ChartAreas(0).AxisY.MinorGrid.LineColor = Color.Gainsboro
            End If

            'データバインド
            chart.DataBind()

            'アノテーション作成
            chart.Annotations().Add(Me.MakeChartAnnotation(0, ds, chart.ChartAreas(0).AxisX, chart.ChartAreas(0).AxisY))
            ' Index 0 adds the permitted callout and 1 adds the not-permitted one. Both are placed
            ' in this chart's axis coordinates.
            chart.Annotations().Add(Me.MakeChartAnnotation(1, ds, chart.ChartAreas(0).AxisX, chart.ChartAreas(0).AxisY))
            Catch ex As NotImplementedException When GlobalModule.ChartCannotDraw
            End Try

            '追加した部屋タブページにバインドされたチャートコントロールを追加
            Me._mainTabControl.TabPages.Item(i).Controls.Add(chart)

        Next

    End Sub

    ''' <summary>
    ''' Pairs a room key with one unit's capacity code, so MakeCharts can sum capacity per room with
    ''' LINQ.
    ''' </summary>
    Private Class RoomHorsepowerCalculation
        Private _roomKey As Integer
        Public Property roomKey() As Integer
            Get
                Return _roomKey
            End Get
            Set(ByVal value As Integer)
                _roomKey = value
            End Set
        End Property

        Private _masterCapacityCode As Decimal
        Public Property masterCapacityCode() As Decimal
            Get
                Return _masterCapacityCode
            End Get
            Set(ByVal value As Decimal)
                _masterCapacityCode = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' 設置面積とそれに対する管長を保持する
    ''' </summary>
    ''' <remarks></remarks>
    Private Function MakeData(ByVal totalArea As Decimal, ByVal totalHP As Decimal, ByVal coef As Decimal, _
                              ByVal isPD As Boolean, ByVal roomHeight As Decimal, ByVal iduR32mREL As Decimal, _
                              ByVal pipeR32Coef As Decimal, ByVal pipelength As Decimal) As DataSet

        '戻り値
        Dim ds As New DataSet

        'データテーブルの作成
        Dim table As New DataTable

        ' Area is stored as Int16, so the area steps, and the final _maxArea, must stay within
        ' Int16 range.
        table.Columns.Add("Area", Type.GetType("System.Int16"))
        table.Columns.Add("Zero", Type.GetType("System.Decimal"))
        table.Columns.Add("Limit", Type.GetType("System.Decimal"))
        table.Columns.Add("Length", Type.GetType("System.Decimal"))

        ds.Tables.Add(table)

        ' The counter is never reset, so it counts every step past the room's area at which the
        ' limit equals _maxLimit, not only consecutive ones.
        Dim i_count As Integer = 0 '"Zero"の連続箇所数
        Dim area As Integer = 0

        Dim is_make As Boolean = False
        Dim zero_row As System.Data.DataRow = Nothing
        Do
            Dim row As System.Data.DataRow = ds.Tables(0).NewRow
            row(0) = area

            ' The same device, capacity and coefficient are used at each integer area. Only area
            ' changes from row to row.
            Dim limit As Decimal = GlobalModule.CalcR32DlLimitLength(Me._fs, Me._sv, isPD, totalHP, coef, area, _maxLimit = 300, False, 0D)

            Dim isDisp As Boolean = True
            row(1) = 0D
            row(2) = limit
            ' Rows where the limit is 0 are held back, and the latest one is remembered. Bound
            ' lines therefore start where the limit becomes non-zero.
            If limit = 0 Then
                isDisp = False
                zero_row = row
            ElseIf is_make = False AndAlso zero_row IsNot Nothing Then
                is_make = True
                '一行前の状態を入れ込む
                Dim a As Boolean = False
                ' The held zero row may already be in the table if its area equaled the room area,
                ' in which case it was added for the Length point. This check avoids adding the
                ' same area twice.
                For row_i As Integer = 0 To ds.Tables(0).Rows.Count - 1
                    If CInt(ds.Tables(0).Rows(row_i)(0)) = CInt(zero_row(0)) Then
                        a = True
                        Exit For
                    End If
                Next
                If a = False Then ds.Tables(0).Rows.Add(zero_row)
            End If

            ' The room's area row is always kept, even when its limit is 0, so the Length marker
            ' is drawn there at the tube-length height.
            If area = totalArea Then
                isDisp = True
                row(3) = pipelength
            End If

            If isDisp Then
                ds.Tables(0).Rows.Add(row)
            End If

            area += 1

            ' The loop ends only after the limit has equaled _maxLimit ten times beyond the room
            ' area. Example: room area 24, with the limit reaching its maximum at 30 and staying
            ' there. Steps 30 to 39 count, and the loop stops with area at 40.
            If limit = _maxLimit AndAlso area > totalArea Then
                i_count += 1
                If i_count = 10 Then
                    Exit Do
                End If
            End If
        Loop
        ' In the example above, _maxArea is 40, one more than the last row's area. The X axis and
        ' the permitted callout use it.
        Me._maxArea = area

        Return ds
    End Function

    ''' <summary>
    ''' Bundles the axes and table extremes needed by the two callout builders. Each instance
    ''' creates its own Arial 10 font.
    ''' </summary>
    Private Class AnnotationSetInfoClass

        Public Sub New()
        End Sub

        Private _font As Font = New Font("Arial", 10, FontStyle.Regular)
        Public ReadOnly Property font() As Font
            Get
                Return _font
            End Get
        End Property

        Private _axisX As DataVisualization.Charting.Axis
        Public Property axisX() As DataVisualization.Charting.Axis
            Get
                Return _axisX
            End Get
            Set(ByVal value As DataVisualization.Charting.Axis)
                _axisX = value
            End Set
        End Property

        Private _axisY As DataVisualization.Charting.Axis
        Public Property axisY() As DataVisualization.Charting.Axis
            Get
                Return _axisY
            End Get
            Set(ByVal value As DataVisualization.Charting.Axis)
                _axisY = value
            End Set
        End Property

        Private _branchPoint As Decimal
        Public Property branchPoint() As Decimal
            Get
                Return _branchPoint
            End Get
            Set(ByVal value As Decimal)
                _branchPoint = value
            End Set
        End Property

        Private _limitMax As Decimal
        Public Property limitMax() As Decimal
            Get
                Return _limitMax
            End Get
            Set(ByVal value As Decimal)
                _limitMax = value
            End Set
        End Property

        Private _areaMin As Decimal
        Public Property areaMin() As Decimal
            Get
                Return _areaMin
            End Get
            Set(ByVal value As Decimal)
                _areaMin = value
            End Set
        End Property

        Private _areaMax As Decimal
        Public Property areaMax() As Decimal
            Get
                Return _areaMax
            End Get
            Set(ByVal value As Decimal)
                _areaMax = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Computes the table's extremes for one room, then hands them to one of the two builders:
    ''' target 0 gives the permitted callout, and any other value the not-permitted one.
    ''' </summary>
    Private Function MakeChartAnnotation(ByVal target As Integer, ByVal ds As DataSet, ByVal AxisX As DataVisualization.Charting.Axis, ByVal AxisY As DataVisualization.Charting.Axis) As DataVisualization.Charting.CalloutAnnotation

        Dim ca As New DataVisualization.Charting.CalloutAnnotation

        Dim branchPoint As Decimal = 0
        ' DataTable.Select evaluates the Max and Min aggregates over the whole table. Indexing (0)
        ' assumes at least one row matches.
        Dim maxLimit As Decimal = CDec(ds.Tables(0).Select("Limit = Max(Limit)", "")(0).Item("Limit"))
        Dim minArea As Decimal = CDec(ds.Tables(0).Select("Area = Min(Area)", "")(0).Item("Area"))
        Dim maxArea As Decimal = CDec(ds.Tables(0).Select("Area = Max(Area)", "")(0).Item("Area"))

        ' The branch point is the area of the first row, in table order, whose limit equals the
        ' maximum. This is where the curve first reaches its ceiling.
        For Each row As System.Data.DataRow In ds.Tables(0).Rows
            If maxLimit = CDec(row("Limit").ToString) Then
                branchPoint = CDec(row("Area").ToString)
                Exit For
            End If
        Next

        Dim info As New AnnotationSetInfoClass
        info.axisX = AxisX
        info.axisY = AxisY
        info.branchPoint = branchPoint
        info.limitMax = maxLimit
        info.areaMin = minArea
        info.areaMax = maxArea

        If target = 0 Then
            'InstallationPermitted
            ca = Me.MakeInstallationPermittedAnnotation(info)
        Else
            'InstallationNotPermitted
            ca = Me.MakeInstallationNotPermittedAnnotation(info)
        End If

        Return ca
    End Function


    ''' <summary>
    ''' Places the permitted label under the curve, on the wider side of the branch point, a quarter
    ''' of that side's span away, at half the maximum limit.
    ''' </summary>
    Private Function MakeInstallationPermittedAnnotation(ByVal info As AnnotationSetInfoClass) As DataVisualization.Charting.CalloutAnnotation

        Dim ca As New DataVisualization.Charting.CalloutAnnotation

        '設置可能
        'ポテンシャルポイント計算
        Dim defaultAnchorX As Decimal = 0
        Dim defaultAnchorY As Decimal = 0

        ' Example: area range 5 to 40 with the branch point at 30. The right span is 10 and the
        ' left span is 25, so X = 30 − Truncate(25 / 4) = 24. With a maximum limit of 120, Y = 60.
        If Math.Abs(info.areaMax - info.branchPoint) > Math.Abs(info.areaMin - info.branchPoint) Then
            defaultAnchorX = info.branchPoint + Math.Truncate(Math.Abs(info.areaMax - info.branchPoint) / 4)
            defaultAnchorY = Math.Truncate(info.limitMax / 2)
        Else
            defaultAnchorX = info.branchPoint - Math.Truncate(Math.Abs(info.areaMin - info.branchPoint) / 4)
            defaultAnchorY = Math.Truncate(info.limitMax / 2)
        End If

        Dim caText As String = getString("D0001F1539")

        ' When the label would run past the right edge, given a quarter of _maxArea as its width,
        ' spaces become line breaks. Example: X 32 plus 10 is greater than a _maxArea of 40. Text
        ' with no space, or only a leading one, is left as it is.
        If Convert.ToDouble(defaultAnchorX) + (_maxArea * 0.25) > _maxArea Then
            If caText.IndexOf(" ") > 0 Then
                caText = caText.Replace(" ", vbCrLf)
            End If
        End If

        '設置可能
        ca.Name = "ca1"                                                      'アノテーション　名前
        ca.Text = caText                                                     'アノテーション　テキスト
        ca.Font = info.font                                                  'アノテーション　フォント
        ca.ForeColor = Color.Black                                           'アノテーション　フォント色
        ca.Alignment = ContentAlignment.BottomCenter                         'テキスト位置：下 or 中央
        ca.BackColor = Color.Transparent                                     '背景色
        ca.ShadowColor = Color.Transparent                                   'シャドーカラー
        ca.LineDashStyle = DataVisualization.Charting.ChartDashStyle.NotSet  '吹き出しライン：なし
        ca.IsSizeAlwaysRelative = False                                      'サイズ調整有効
        ca.AxisX = info.axisX                                               '対象軸：X軸
        ca.AxisY = info.axisY                                                '対象軸：Y軸
        ' Because AxisX and AxisY are set, X and Y are read as data values on those axes rather
        ' than as chart percentages.
        ca.X = Convert.ToDouble(defaultAnchorX)                              '表示位置：x座標
        ca.Y = Convert.ToDouble(defaultAnchorY)                              '表示位置：y座標

        Return ca
    End Function

    ''' <summary>
    ''' Places the not-permitted label at the left edge, just above the limit line, inside the
    ''' headroom the Y axis adds above _maxLimit.
    ''' </summary>
    Private Function MakeInstallationNotPermittedAnnotation(ByVal info As AnnotationSetInfoClass) As DataVisualization.Charting.CalloutAnnotation

        Dim ca As New DataVisualization.Charting.CalloutAnnotation

        '設置不可

        'ポテンシャルポイント計算
        Dim defaultAnchorY As Decimal = 0

        ' The offsets keep the label below the axis maximum: 50 + 8 = 58 of 60, 120 + 18 = 138 of
        ' 140, 180 + 18 = 198 of 200, and 300 + 24 = 324 of 350.
        Select Case _maxLimit
            Case 50
                defaultAnchorY = _maxLimit + 8
            Case 300, 500
                defaultAnchorY = _maxLimit + 24
            Case Else
                defaultAnchorY = _maxLimit + 18
        End Select


        '設置不可
        ca.Name = "ca2"                                                      'アノテーション　名前
        ca.Text = getString("D0001F1538")                                    'アノテーション　テキスト
        ca.Font = info.font                                                  'アノテーション　フォント
        ca.ForeColor = Color.Black                                           'アノテーション　フォント色
        ca.Alignment = ContentAlignment.BottomCenter                         'テキスト位置：下 or 中央
        ca.BackColor = Color.Transparent()                                  '背景色
        ca.ShadowColor = Color.Transparent()                                'シャドーカラー
        ca.LineDashStyle = DataVisualization.Charting.ChartDashStyle.NotSet  '吹き出しライン：なし
        ca.IsSizeAlwaysRelative = False                                      'サイズ調整有効
        ca.AxisX = info.axisX                                                '対象軸：X軸
        ca.AxisY = info.axisY                                                '対象軸：Y軸

        ca.X = 0                                                             '表示位置：x座標
        ca.Y = Convert.ToDouble(defaultAnchorY)                              '表示位置：y座標

        Return ca
    End Function

    ''' <summary>
    ''' The only handler shown, wired to the close button. It closes the dialog.
    ''' </summary>
    Private Sub CloseClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _quitButton.Click
        Me.Close()
    End Sub

#End Region

End Class
