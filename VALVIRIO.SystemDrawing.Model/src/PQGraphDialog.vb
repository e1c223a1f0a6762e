'==========================================================================
'
'  File:PQGraphDialog.vb
'  Description:
' Pressure CurveGraph Dialog
'  Version:1.00
'
'==========================================================================

Imports System.Text
Imports System.IO

Imports System.Windows.Forms.DataVisualization.Charting

''' <summary>
''' Shows an indoor unit's fan pressure–airflow curves as a line chart in a dialog, with the chart
''' built once, from the constructor. DisplayChart walks the unit's DuctResult.FactorList and turns
''' each factor into a two-point line series labelled with its pressure setting. It then adds one
''' vertical standard-air-volume line and a single marker for the unit's required air volume and
''' static pressure. GetMaxPressure fixes the Y range and the height of that vertical line.
''' GetDisplayPoint rounds the X range to whole hundreds. The two mouse handlers let the user drag
''' the window by its bottom panel or by the chart.
''' </summary>
Public Class PQGraphDialog
#Region "定数定義"
    ''' <summary>最低静圧</summary>
    Private Const MinimumSP As Integer = 0
    ''' <summary>最高静圧</summary>
    Private Const MaximumSP As Integer = 200
#End Region

#Region "変数定義"
    ''' <summary>
    ''' Unit whose DuctResult and required point are drawn; DisplayChart and GetMaxPressure read it
    ''' without a null check, so it must be set before either runs.
    ''' </summary>
    Private _targetIu As IndoorUnit = Nothing
    ''' <summary>
    ''' When True, each curve's first point is computed from HighSensible_Q instead of being taken
    ''' from the fan speed's own P point.
    ''' </summary>
    Private _isHiSensible As Boolean = False
    ' フォームドラッグ関連変数定義
    Private _mousepoint As Point

#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' Builds the whole chart here, so the dialog shows a fixed snapshot of the unit's data at
    ''' construction time.
    ''' </summary>
    Public Sub New(ByVal iu As IndoorUnit, ByVal IsHiSensible As Boolean)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        SetFont(Me)

        ' Both fields must be assigned before DisplayChart is called, because it reads them to
        ' build every series.
        _targetIu = iu
        _isHiSensible = IsHiSensible
        ' 最初は線でデータを描画する。
        Me.DisplayChart()
        ' Runs after the chart is built, leaving the window with an empty caption.
        Me.Text = String.Empty

    End Sub
#End Region

#Region "フォント設定"
    Private Sub SetFont(ByVal ctrl As Control)
    End Sub
#End Region

#Region "Closeボタン押下"
    Private Sub _closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _closeButton.Click
        Me.Close()
    End Sub
#End Region

#Region "Chart 表示処理"
    ''' <summary>
    ''' Clears all titles, series and areas first, so the chart never mixes in an earlier drawing.
    ''' When DuctResult.maximumAV is 0, nothing is added and the chart stays blank.
    ''' </summary>
    Private Sub DisplayChart()

        ' Holds the current factor's series name; it is later reused as the name of the
        ' required-point series.
        Dim pressureName As String = String.Empty
        Dim standardAirVolumeName As String = String.Empty
        ' Standard air volume of the previous factor, starting at 0. A factor whose
        ' StandardAirVolume is 0 therefore never triggers the vertical line.
        Dim tempStandardAirVolume As Decimal = 0D
        Dim resource As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()


        ' Largest X among the first points of all curves, and of the standard-air-volume line; it
        ' becomes the X-axis maximum.
        Dim hiSensibleAirVolume As Decimal = 0

        ' Taken before the early return and the area setup; it serves as both the Y-axis maximum
        ' and the top of the vertical standard line.
        Dim tempMaxValue As Decimal = Me.GetMaxPressure()
        ' Mono difference (GlobalModule.ChartCannotDraw): Mono's Chart has no titles and takes no
        ' area, series or point, so under Mono the chart stays blank. The title below is added as
        ' New Title(text), as Titles.Add(text) does: Mono's TitleCollection lacks Add(String),
        ' and a call to it would keep this whole routine from running.
        If ChartCannotDraw Then Return

        'Chartに表示中のデータをクリアする。
        Me._mainChart.Titles.Clear()
        Me._mainChart.Series.Clear()
        Me._mainChart.ChartAreas.Clear()

        ' Only a nonzero maximum air volume gets an area, title and series; otherwise the cleared
        ' chart is left empty.
        If _targetIu.DuctResult.maximumAV <> 0 Then
            ' The area gets an empty name, so every later access uses ChartAreas(0).
            Me._mainChart.ChartAreas.Add("")
            ' Chart タイトルの表示
            Me._mainChart.Titles.Add(New Title(""))
            ' "D0001F1433", "SA", "SA"
            Me._mainChart.Titles(0).Text = resource.GetString("D0001F1433")
            ' Font and alignment are set on Titles(0), the only title, right after it is added.
            Me._mainChart.Titles(0).Font = New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point, 0)
            Me._mainChart.Titles(0).Alignment = ContentAlignment.TopCenter

            ' PQ曲線データ準備
            Dim maxPressureSeriesName As String
            ' Set only in hi-sensible mode, from the factor's own Calculation at HighSensible_Q.
            Dim valueY As Decimal
            'フル増加対応
            Dim minVal As Decimal = Decimal.MaxValue
            ' One series per factor. If no factor matches a case below, minVal stays at
            ' Decimal.MaxValue and the X minimum falls back to GetDisplayPoint(0) = -100.
            For Each UnitSpeedData As FixedDuctCalclationFactor In _targetIu.DuctResult.FactorList
                ' 静圧別のPQ曲線
                Select Case UnitSpeedData.FanSpeed
                    ' The series name joins PressureSetting and a speed label, e.g. setting 50 at
                    ' High gives "50 Pa - High". The name is the key for every Series(...) lookup
                    ' below.
                    Case GlobalModule.FanSpeeds.High
                        pressureName = UnitSpeedData.PressureSetting.ToString() + " Pa - High"
                    Case GlobalModule.FanSpeeds.MediumPlus
                        pressureName = UnitSpeedData.PressureSetting.ToString() + " Pa - MiddleHigh"
                    Case GlobalModule.FanSpeeds.Medium
                        pressureName = UnitSpeedData.PressureSetting.ToString() + " Pa - Middle"
                    Case GlobalModule.FanSpeeds.LowPlus
                        pressureName = UnitSpeedData.PressureSetting.ToString() + " Pa - MiddleLow"
                    Case GlobalModule.FanSpeeds.Low
                        pressureName = UnitSpeedData.PressureSetting.ToString() + " Pa - Low"
                End Select
                Me._mainChart.Series.Add(pressureName)

                '========================================
                '  Pハイセンシブル
                '========================================
                'Pハイセンシブルグラフ描画
                If _isHiSensible = True Then
                    ' The hi-sensible point is added before the Select below, so it becomes
                    ' Points(0) and the speed's Q point becomes Points(1).
                    valueY = UnitSpeedData.Calculation(UnitSpeedData.HighSensible_Q)
                    Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.HighSensible_Q, valueY)
                    'フル増加対応
                    If hiSensibleAirVolume < UnitSpeedData.HighSensible_Q Then
                        ' Keeps the largest first-point X seen so far, whichever mode supplied it.
                        hiSensibleAirVolume = UnitSpeedData.HighSensible_Q
                    End If
                End If

                ' Each case adds at most one first point (skipped in hi-sensible mode, which
                ' already added one) plus one second point. A matched factor thus always ends with
                ' exactly two points. For Medium, the first point comes from Qmid and the second
                ' from Pmid.
                Select Case UnitSpeedData.FanSpeed
                    Case GlobalModule.FanSpeeds.High
                        If _isHiSensible = False Then
                            Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.Pmax_Q, UnitSpeedData.Pmax_P)
                            'フル増加対応
                            If hiSensibleAirVolume < UnitSpeedData.Pmax_Q Then
                                hiSensibleAirVolume = UnitSpeedData.Pmax_Q
                            End If
                        End If
                        ' Added in both modes; it is always the series' last point.
                        Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.Qmax_Q, UnitSpeedData.Qmax_P)
                        ' minVal keeps the smallest value over every pass. The X-axis minimum
                        ' therefore covers the fan speeds of all factors in the list, taken over
                        ' all factors.
                        minVal = Math.Min(minVal, _targetIu.DuctResult.FactorList.Min(Function(f) f.Qmax_Q))
                    Case GlobalModule.FanSpeeds.MediumPlus
                        If _isHiSensible = False Then
                            Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.PmidH_Q, UnitSpeedData.PmidH_P)
                            'フル増加対応
                            If hiSensibleAirVolume < UnitSpeedData.PmidH_Q Then
                                hiSensibleAirVolume = UnitSpeedData.PmidH_Q
                            End If
                        End If
                        Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.QmidH_Q, UnitSpeedData.QmidH_P)
                        minVal = Math.Min(minVal, _targetIu.DuctResult.FactorList.Min(Function(f) f.QmidH_Q))
                    Case GlobalModule.FanSpeeds.Medium
                        If _isHiSensible = False Then
                            Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.Qmid_Q, UnitSpeedData.Qmid_P)
                            'フル増加対応
                            If hiSensibleAirVolume < UnitSpeedData.Qmid_Q Then
                                hiSensibleAirVolume = UnitSpeedData.Qmid_Q
                            End If
                        End If
                        Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.Pmid_Q, UnitSpeedData.Pmid_P)
                        minVal = Math.Min(minVal, _targetIu.DuctResult.FactorList.Min(Function(f) f.Pmid_Q))
                    Case GlobalModule.FanSpeeds.LowPlus
                        If _isHiSensible = False Then
                            Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.PmidL_Q, UnitSpeedData.PmidL_P)
                            'フル増加対応
                            If hiSensibleAirVolume < UnitSpeedData.PmidL_Q Then
                                hiSensibleAirVolume = UnitSpeedData.PmidL_Q
                            End If
                        End If
                        Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.QmidL_Q, UnitSpeedData.QmidL_P)
                        minVal = Math.Min(minVal, _targetIu.DuctResult.FactorList.Min(Function(f) f.QmidL_Q))
                    Case GlobalModule.FanSpeeds.Low
                        If _isHiSensible = False Then
                            Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.Pmin_Q, UnitSpeedData.Pmin_P)
                            'フル増加対応
                            If hiSensibleAirVolume < UnitSpeedData.Pmin_Q Then
                                hiSensibleAirVolume = UnitSpeedData.Pmin_Q
                            End If
                        End If
                        Me._mainChart.Series(pressureName).Points.AddXY(UnitSpeedData.Qmin_Q, UnitSpeedData.Qmin_P)
                        minVal = Math.Min(minVal, _targetIu.DuctResult.FactorList.Min(Function(f) f.Qmin_Q))
                End Select

                '選択静圧は目立たせる
                If _targetIu.DuctResult.DifferPressure > 0 Then
                    If _targetIu.DuctResult.PressureSetting = UnitSpeedData.PressureSetting Then
                        Me._mainChart.Series(pressureName).Color = Color.Red
                        Me._mainChart.Series(pressureName).BorderDashStyle = ChartDashStyle.Solid
                    Else
                        Me._mainChart.Series(pressureName).Color = Color.Black
                        Me._mainChart.Series(pressureName).BorderDashStyle = ChartDashStyle.Dash
                    End If
                Else
                    Me._mainChart.Series(pressureName).Color = Color.Black
                    Me._mainChart.Series(pressureName).BorderDashStyle = ChartDashStyle.Dash
                End If

                ' Markers and legend entries are off, so each factor shows as a plain 2-pixel line
                ' identified only by its point label.
                Me._mainChart.Series(pressureName).MarkerStyle = DataVisualization.Charting.MarkerStyle.None
                Me._mainChart.Series(pressureName).IsVisibleInLegend = False
                Me._mainChart.Series(pressureName).ChartType = SeriesChartType.Line
                Me._mainChart.Series(pressureName).BorderWidth = 2
                Me._mainChart.Series(pressureName).Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point, 0)

                ' Label text, e.g. setting 100 gives "100 (Pa)", with the DNCode in parentheses on
                ' a second line when that code is non-empty.
                maxPressureSeriesName = UnitSpeedData.PressureSetting.ToString() + " (Pa)"
                If Not String.IsNullOrEmpty(UnitSpeedData.DNCode) Then
                    maxPressureSeriesName = maxPressureSeriesName + vbNewLine + "(" + UnitSpeedData.DNCode + ")"
                End If
                ' The label goes on the point with the smaller X, the left end of the line; on a
                ' tie, Points(1) gets it. This indexing relies on the series holding at least two
                ' points.
                If Me._mainChart.Series(pressureName).Points(0).XValue < Me._mainChart.Series(pressureName).Points(1).XValue Then
                    Me._mainChart.Series(pressureName).Points(0).Label = maxPressureSeriesName
                Else
                    Me._mainChart.Series(pressureName).Points(1).Label = maxPressureSeriesName
                End If

                ' With the label on the leftmost point, "Left" places the text to the left of the
                ' line's start.
                Me._mainChart.Series(pressureName).CustomProperties = "LabelStyle=Left"

                '標準風量をグラフに追加
                standardAirVolumeName = "StandardAirVolume"
                ' Checked only when the value changes from the previous factor. The IndexOf test
                ' inside means only the first qualifying standard air volume is ever drawn; later
                ' differing values are skipped.
                If tempStandardAirVolume <> UnitSpeedData.StandardAirVolume Then
                    ' The loop body runs only on its first pass: it adds the series and then
                    ' leaves.
                    For Each chartSeries As Series In Me._mainChart.Series
                        If Me._mainChart.Series.IndexOf(standardAirVolumeName) < 0 Then
                            Me._mainChart.Series.Add(standardAirVolumeName)
                            ' The two points run from (StandardAirVolume, Y maximum) down to
                            ' (StandardAirVolume, 0), a vertical line spanning the whole Y axis.
                            Me._mainChart.Series(standardAirVolumeName).Points.AddXY(UnitSpeedData.StandardAirVolume, tempMaxValue)
                            Me._mainChart.Series(standardAirVolumeName).Points.AddXY(UnitSpeedData.StandardAirVolume, 0)
                            Me._mainChart.Series(standardAirVolumeName).MarkerStyle = DataVisualization.Charting.MarkerStyle.None
                            Me._mainChart.Series(standardAirVolumeName).IsVisibleInLegend = False
                            Me._mainChart.Series(standardAirVolumeName).ChartType = SeriesChartType.Line
                            Me._mainChart.Series(standardAirVolumeName).BorderDashStyle = ChartDashStyle.Solid
                            Me._mainChart.Series(standardAirVolumeName).BorderWidth = 1
                            Me._mainChart.Series(standardAirVolumeName).Color = Color.Blue
                            Me._mainChart.Series(standardAirVolumeName).Font = New Font("Arial", 9, FontStyle.Regular, GraphicsUnit.Point, 0)

                            '標準風量の補足表示
                            Me._mainChart.Series(standardAirVolumeName).LabelForeColor = Color.Blue
                            ' Smart labels may leave the plot area and move up and to the right,
                            ' so the top label is not clipped at the axis edge.
                            Me._mainChart.Series(standardAirVolumeName).SmartLabelStyle.Enabled = True
                            Me._mainChart.Series(standardAirVolumeName).SmartLabelStyle.AllowOutsidePlotArea = DataVisualization.Charting.LabelOutsidePlotAreaStyle.Yes
                            Me._mainChart.Series(standardAirVolumeName).SmartLabelStyle.MovingDirection = DataVisualization.Charting.LabelAlignmentStyles.TopRight
                            '"D0001F1434","{0} m³/h", "{0} m³/h"
                            Me._mainChart.Series(standardAirVolumeName).Points(0).Label = String.Format(resource.GetString("D0001F1434"), UnitSpeedData.StandardAirVolume.ToString())
                            Me._mainChart.Series(standardAirVolumeName).CustomProperties = "LabelStyle=Top"
                            ' Leaves the enumeration right after Series.Add, so iteration never
                            ' continues over the changed collection.
                            Exit For
                        End If
                    Next
                End If
                ' Recorded after every factor, so the next factor is compared with this one.
                tempStandardAirVolume = UnitSpeedData.StandardAirVolume

            Next

            ' 風量要求点をグラフに追加
            pressureName = "RequirePoint"
            ' A single magenta circle at the unit's required air volume and static pressure, shown
            ' as a point rather than a line.
            Me._mainChart.Series.Add(pressureName)
            Me._mainChart.Series(pressureName).Points.AddXY(_targetIu.RequireAirVolume, _targetIu.RequireStaticPressure)
            Me._mainChart.Series(pressureName).Color = Color.Magenta
            Me._mainChart.Series(pressureName).MarkerStyle = DataVisualization.Charting.MarkerStyle.Circle
            Me._mainChart.Series(pressureName).MarkerSize = 12
            Me._mainChart.Series(pressureName).ChartType = SeriesChartType.Point
            Me._mainChart.Series(pressureName).IsVisibleInLegend = False

            '軸のタイトル表示 "D0001F0367", "Airvolume", "Airflow"

            Me._mainChart.ChartAreas(0).AxisX.Title = resource.GetString("D0001F0367") + " (m³/h)"
            ' With margins off, the axis starts and ends exactly at the Minimum and Maximum set
            ' below.
            Me._mainChart.ChartAreas(0).AxisX.IsMarginVisible = False

            '軸表示範囲設定 "D0005F0140", "Externalstaticpressure", "Externalstaticpressure"
            Me._mainChart.ChartAreas(0).AxisX.Minimum = GetDisplayPoint(If(minVal = Decimal.MaxValue, 0D, minVal))
            'フル増加対応
            If Me._mainChart.Series.IndexOf(standardAirVolumeName) >= 0 AndAlso hiSensibleAirVolume < Me._mainChart.Series(standardAirVolumeName).Points(0).XValue Then
                ' Widens the X range so the vertical standard line stays inside the plot when it
                ' lies right of every curve's first point.
                hiSensibleAirVolume = Me._mainChart.Series(standardAirVolumeName).Points(0).XValue
            End If
            ' Rounds up to a whole hundred plus 100, e.g. 1234 gives 1300 and 1250 gives 1400;
            ' that suits the 100-step grid set next.
            Me._mainChart.ChartAreas(0).AxisX.Maximum = GetDisplayPoint(hiSensibleAirVolume, True)
            Me._mainChart.ChartAreas(0).AxisX.Interval = 100
            Me._mainChart.ChartAreas(0).AxisX.MajorGrid.Enabled = True
            Me._mainChart.ChartAreas(0).AxisX.MajorGrid.LineColor = Color.Silver
            Me._mainChart.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = ChartDashStyle.Dot
            ' The Y title is the localized pressure name plus " (Pa)", optionally followed by an
            ' extra localized key.
            Dim yName As String = resource.GetString("D0005F0140") + " (Pa)"
            Dim key As String = resource.GetString("D0001F1493")
            If Not String.IsNullOrEmpty(key) Then
                ' The key is prefixed with five spaces, and the title is then left-padded by the
                ' padded key's length. For a 3-character key, 8 spaces go on each side, so the
                ' main text keeps equal padding on both ends.
                key = Space(5) & key
                yName = Space(key.Length) & yName & key
            End If
            Me._mainChart.ChartAreas(0).AxisY.Title = yName

            ' Y runs from 0 to GetMaxPressure's result, with grid steps of 50.
            Me._mainChart.ChartAreas(0).AxisY.Minimum = MinimumSP
            Me._mainChart.ChartAreas(0).AxisY.Maximum = tempMaxValue
            Me._mainChart.ChartAreas(0).AxisY.Interval = 50

            Me._mainChart.ChartAreas(0).AxisY.MajorGrid.Enabled = True
            Me._mainChart.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Silver

        End If

    End Sub
#End Region

#Region "差圧タイプ依存の表示範囲設定"

    ''' <summary>
    ''' Snaps an air volume to the 100-step grid. For a maximum, it rounds to the nearest hundred
    ''' (halves away from zero) and adds 100. For a minimum, it floors to a hundred and subtracts
    ''' 100, e.g. 830 or 800 both give 700.
    ''' </summary>
    Private Function GetDisplayPoint(ByVal airVolume As Decimal, Optional ByVal isMaximum As Boolean = False) As Decimal
        Dim retValue As Decimal = 0

        If isMaximum = True Then
            retValue = (Math.Round(airVolume / 100, MidpointRounding.AwayFromZero) * 100) + 100
        Else
            retValue = (Math.Floor(airVolume / 100) * 100) - 100
        End If
        Return retValue
    End Function
#End Region

#Region "外部静圧最大値の取得"
    ''' <summary>
    ''' Scans all ten P values of every factor, whatever its fan speed. Below 200 it returns 200.
    ''' Otherwise it climbs from 200 in steps of 10 until at least 20 Pa of headroom remains, e.g.
    ''' 245 gives 270 and exactly 200 gives 220. An empty list yields 200.
    ''' </summary>
    Private Function GetMaxPressure()
        Dim tempMaxValue As Decimal = 0
        Dim retValue As Decimal = 0

        For Each flist As FixedDuctCalclationFactor In _targetIu.DuctResult.FactorList
            tempMaxValue = Math.Max(tempMaxValue, Math.Max(flist.Pmax_P, flist.Qmax_P))
            tempMaxValue = Math.Max(tempMaxValue, Math.Max(flist.PmidH_P, flist.QmidH_P))
            tempMaxValue = Math.Max(tempMaxValue, Math.Max(flist.Pmid_P, flist.Qmid_P))
            tempMaxValue = Math.Max(tempMaxValue, Math.Max(flist.PmidL_P, flist.QmidL_P))
            tempMaxValue = Math.Max(tempMaxValue, Math.Max(flist.Pmin_P, flist.Qmin_P))
        Next

        If tempMaxValue < MaximumSP Then
            retValue = MaximumSP
        Else
            Dim tempValue As Decimal = MaximumSP
            Do
                tempValue = tempValue + 10
            Loop While tempValue - tempMaxValue < 20
            retValue = tempValue
        End If
        Return retValue
    End Function
#End Region

#Region "マウスイベント処理"
    ''' <summary>
    ''' Shared by the panel and the chart; it stores the press position relative to the control that
    ''' was clicked.
    ''' </summary>
    Private Sub FormClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _bottomPanel.MouseDown, _mainChart.MouseDown

        'フォーム上でマウスダウン
        If e.Button = MouseButtons.Left Then
            'クリック位置を記憶
            _mousepoint = New Point(e.X, e.Y)
        End If
    End Sub

    ''' <summary>
    ''' While the left button is held, the form shifts by the cursor's offset from the stored point,
    ''' keeping the grabbed spot under the pointer; the stored point is not updated.
    ''' </summary>
    Private Sub FormMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _bottomPanel.MouseMove, _mainChart.MouseMove
        'フォーム上でドラッグ
        If e.Button = MouseButtons.Left Then
            'クリック位置から移動量を計算
            Me.Left += e.X - _mousepoint.X
            Me.Top += e.Y - _mousepoint.Y
        End If

    End Sub
#End Region
End Class
