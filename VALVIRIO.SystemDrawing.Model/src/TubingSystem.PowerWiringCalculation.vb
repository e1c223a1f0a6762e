' Syncs the system's power-wiring data with the drawing page, and also holds the system's capacity
' calculation, outdoor-unit setup and shape search helpers. Power wires, breakers, supply texts
' and decoration lines each keep their drawn shape in a Shape property.
' RemakeShapePowerWiringObjects draws items whose Shape is still Nothing.
' RefreshPowerWiringObjects recolours drawn items and drops data whose Shape has become Nothing.
' Other parts copy riser symbols onto the active floor, copy calculation results into properties,
' rebuild the outdoor-unit list from a fixed unit, work out an outdoor-unit power input, and
' search for a shape by layer and type.
Option Strict On

Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "動力配線"

    ''' <summary>
    ''' 動力配線データリストを図面に反映します。（ブレーカー含む、ハンドモード作図用）
    ''' </summary>
    ''' <param name="floorKey">
    ''' <para>指定したフロアのみ作図する場合は、フロアキーを指定します（0以下はすべてのフロアが対象）。</para>
    ''' </param>
    Public Sub RemakeShapePowerWiringObjects(Optional floorKey As Integer = 0)
        ' The floor layer key is worked out once from the requested floorKey and assigned to every
        ' shape made in this call, whatever each item's own FloorKey is.
        Dim drawFloorLayerKey As Integer = ConvertToFloorLayerKey(CInt(ReservedLayerKeys.配管露出), floorKey)

        '動力配線
        For Each pw In Me._powerWires
            ' Only items with no shape yet are drawn, so calling this again after a full draw adds
            ' nothing; the floor filter applies only to those undrawn items.
            If pw.Shape Is Nothing Then
                If floorKey > 0 AndAlso pw.FloorKey <> floorKey Then
                    Continue For
                End If

                ' The polyline is created on the base exposed-piping layer and moved to the
                ' floor-specific layer further down, before the refresh.
                Dim shape = Me.SdoPage.Shapes.AddPolyline(CInt(ReservedLayerKeys.配管露出))
                Me.InitializeSpgSdoPolylineShape(shape, InputModeTypes.電源配線, 0)
                ' Tagging the shape with its PowerWire lets code that finds the shape get back to
                ' the wiring data.
                shape.Tag = pw

                ' A wire is always a single straight segment from Pin1 to Pin2, with exactly two
                ' vertexes.
                shape.Vertexes.Add(pw.Pin1.X, pw.Pin1.Y)
                shape.Vertexes.Add(pw.Pin2.X, pw.Pin2.Y)

                shape.LineColor = pw.LineColor
                shape.LineWidth = 3.0F
                ' Clearing the print-width entries leaves only the fixed 3.0 screen width set just
                ' above.
                shape.LinePrintWidth.Items.Clear()
                shape.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
                shape.LayerKey = drawFloorLayerKey
                shape.Refresh()

                pw.Shape = shape
            End If
        Next

        'ブレーカー回路
        For Each breaker In Me._circuitBreakerDataList

            If breaker.Shape Is Nothing Then
                If floorKey > 0 AndAlso breaker.FloorKey <> floorKey Then
                    Continue For
                End If

                ' A breaker is drawn as a symbol at its single pin point, in the colour its own
                ' data reports.
                breaker.Shape = breaker.CreateShape(Me.SdoPage, CType(drawFloorLayerKey, ReservedLayerKeys), breaker.Pin.ToPoint, breaker.GetDrawColor, 0)
            End If
        Next

        '電源内容テキスト
        For Each data As PowerSupplyTextData In Me._powerSupplyTextDataList

            If data.Shape Is Nothing Then
                If floorKey > 0 AndAlso data.FloorKey <> floorKey Then
                    Continue For
                End If

                ' A supply text is drawn at its pin with its current Text, so later text edits
                ' need RefreshPowerWiringObjects to reach the shape.
                data.Shape = data.CreateShape(Me.SdoPage, CType(drawFloorLayerKey, ReservedLayerKeys), data.Pin.ToPoint, data.GetDrawColor, data.Text)
            End If
        Next

        '電源内容の○、▽
        For Each data As PowerDecorationLineData In Me._powerDecorationLineDataList

            If data.Shape Is Nothing Then
                If floorKey > 0 AndAlso data.FloorKey <> floorKey Then
                    Continue For
                End If

                ' A decoration line (circle or triangle mark) spans Pin1 to Pin2 and is stored
                ' back on the data so it is not drawn twice.
                Dim shape = data.CreateShape(Me.SdoPage, CType(drawFloorLayerKey, ReservedLayerKeys), data.Pin1, data.Pin2, data.GetDrawColor)
                data.Shape = shape
            End If
        Next

    End Sub

    ''' <summary>
    ''' 動力配線データリストの色を更新します。
    ''' </summary>
    Public Sub RefreshPowerWiringObjects()

        ' A wire whose Shape is Nothing counts as deleted from the drawing. It is only collected
        ' here, because removing from _powerWires inside this For Each would break the
        ' enumeration.
        Dim removeList As New List(Of PowerWire)
        For Each pw In Me._powerWires
            If pw.Shape Is Nothing Then
                removeList.Add(pw)
            Else
                ' Wire colour is looked up from DrawColorType through the shared PowerBaseData
                ' helper. The other kinds ask their own instance for the colour.
                Dim drawColor = PowerBaseData.GetDrawColor(pw.DrawColorType)
                pw.Shape.LineColor = drawColor
                pw.Shape.Refresh()
            End If
        Next

        'すでに削除されている
        For Each pw In removeList
            ' Pruning happens only after the loop has finished, so each list keeps only items that
            ' still have a shape.
            Me._powerWires.Remove(pw)
        Next
        removeList.Clear()

        ' Breakers follow the same pattern: recolour the ones drawn, then prune the ones without a
        ' shape.
        Dim removeList2 As New List(Of CircuitBreakerData)
        For Each breaker In Me._circuitBreakerDataList
            If breaker.Shape Is Nothing Then
                removeList2.Add(breaker)
            Else
                Dim drawColor = breaker.GetDrawColor()
                breaker.Shape.LineColor = drawColor
                breaker.Shape.Refresh()
            End If
        Next

        'すでに削除されている
        For Each breaker In removeList2
            Me._circuitBreakerDataList.Remove(breaker)
        Next
        removeList2.Clear()

        ' Supply texts get both their Text and TextColor pushed to the shape. This is the only
        ' place an edited text reaches the drawing.
        Dim removeList3 As New List(Of PowerSupplyTextData)
        For Each data As PowerSupplyTextData In Me._powerSupplyTextDataList
            If data.Shape Is Nothing Then
                removeList3.Add(data)
            Else
                Dim drawColor = data.GetDrawColor()
                data.Shape.Text = data.Text
                data.Shape.TextColor = drawColor
                data.Shape.Refresh()
            End If
        Next

        For Each data As PowerSupplyTextData In removeList3
            Me._powerSupplyTextDataList.Remove(data)
        Next
        removeList3.Clear()

        ' Decoration lines get their line colour reapplied, then shapeless entries are pruned.
        Dim removeList4 As New List(Of PowerDecorationLineData)
        For Each data As PowerDecorationLineData In Me._powerDecorationLineDataList
            If data.Shape Is Nothing Then
                removeList4.Add(data)
            Else
                Dim drawColor = data.GetDrawColor()
                data.Shape.LineColor = drawColor
                data.Shape.Refresh()
            End If
        Next

        For Each data As PowerDecorationLineData In removeList4
            Me._powerDecorationLineDataList.Remove(data)
        Next
        removeList4.Clear()

        ' Pull boxes apply their colour through SetDrawColor rather than by setting shape
        ' properties here.
        Dim removeList5 As New List(Of PullBoxData)
        For Each data As PullBoxData In Me._pullBoxDataList
            If data.Shape Is Nothing Then
                removeList5.Add(data)
            Else
                Dim drawColor = data.GetDrawColor()
                data.SetDrawColor(drawColor)
            End If
        Next

        For Each data As PullBoxData In removeList5
            Me._pullBoxDataList.Remove(data)
        Next
        removeList4.Clear()
    End Sub

    ''' <summary>
    ''' ブレーカー回路の連番のユニークキーを取得します。
    ''' </summary>
    Public Function GetCircuitBreakerUniqueKey() As Integer

        ' Keys start one past the stored count and skip any value already used by a breaker or
        ' supply text, so both lists share one key space. Example: count 4, with keys 5 and 6
        ' taken, tries 5, then 6, then returns 7.
        Dim no As Integer = Me._powerWiringCreateCount + 1
        Do While True
            If Me._circuitBreakerDataList.Where(Function(d) d.UniqueKey = no).Count >= 1 OrElse
               Me._powerSupplyTextDataList.Where(Function(d) d.UniqueKey = no).Count >= 1 Then
                no = no + 1
            Else
                Exit Do
            End If
        Loop

        '作図済み数
        Me._powerWiringCreateCount = no

        Return no
    End Function

#End Region

#Region "配管作図"

    ''' <summary>
    ''' Risers変更後に画面に作図済みのRiser配管を更新します。
    ''' </summary>
    Public Sub RefreshRiserWiringHandMode(baseLayer As ReservedLayerKeys)

        ' Risers are redrawn only in the building (3D) structure with at least two floors;
        ' otherwise, or with no risers, nothing changes.
        If Me.FloorStructure = FloorStructureKey.Building AndAlso Me.Floors.Count >= 2 Then
            '立体モードの場合

            If Me.Risers.Any = False Then
                Return
            End If

            ' Only the active floor's layer under baseLayer is touched; riser shapes on other
            ' floors are left alone.
            Dim layerKey = ConvertToFloorLayerKey(baseLayer, ActiveFloorKey)

            'まず既存のRiserを消す
            Dim copyOriginalShapes As New List(Of SdoShape)
            ' Matching shapes are gathered first and removed in a second loop, because removing
            ' from Shapes while enumerating it would break the For Each.
            For Each sdoObj In Me.SdoPage.Shapes
                If TypeOf sdoObj.Tag Is Riser AndAlso sdoObj.LayerKey = layerKey Then
                    copyOriginalShapes.Add(sdoObj)
                End If
            Next
            For Each sdoObj In copyOriginalShapes
                Me.SdoPage.Shapes.Remove(sdoObj, True)
            Next

            'アクティブフロアのRiserのみ取得
            Dim activeFloorRisers = Me.Risers.Where(Function(riser) riser.FloorKey = ActiveFloorKey)

            ' Each active-floor riser's shape is copied. Every shape the copy returns is moved to
            ' the floor layer and locked, so dragging the original does not also pick up the copy
            ' sitting at the same position.
            If activeFloorRisers.Any Then
                'アクティブフロアのRisersを再作図する
                For Each riser In activeFloorRisers

                    'シンボルをコピー
                    For Each sdoObj In Me.SdoPage.Shapes.AddShapeCopy(riser.Shape, Nothing, Nothing, True)

                        '立体モードのFloor別レイヤキーにする
                        sdoObj.LayerKey = layerKey
                        'コピーした場合、元オブジェクトと同じ位置に作図されるため、同一オブジェクトにならないようにロック
                        '元オブジェクトをドラッグしても動かないようにロックが必要
                        sdoObj.MoveLocked = True
                        sdoObj.Refresh()
                    Next

                Next
            End If
        End If
    End Sub

#End Region

#Region "計算"

    ''' <summary>
    ''' 計算書を計算し結果をプロパティへ反映
    ''' </summary>
    ''' <returns></returns>
    Public Function Calculation() As CalculationActualCapacity
        ' A new calculator is built over this system for every call. The cooling and heating
        ' results are copied into properties, and the calculator is returned for callers that need
        ' the full detail.
        Dim calc = New CalculationActualCapacity(Me)
        calc.Calculation()

        Me.CorrectedOUCapacityCool = calc.ResultOU_Cool.Corrected
        Me.CorrectedOUCapacityHeat = calc.ResultOU_Heat.Corrected
        Me.IURequiredSumCool = calc.ResultOU_Cool.Required
        Me.IURequiredSumHeat = calc.ResultOU_Heat.Required
        Me.StdDiversityValue = calc.ResultOU_Cool.StdDiversityValue

        '2枚目用
        Me.TotalElevation = New Dictionary(Of String, Decimal)
        For Each kvp In calc.Result_Cool
            Me.TotalElevation.Add(kvp.Key, kvp.Value.I_室外上_室内下_落差)
        Next

        Return calc
    End Function

#End Region

#Region "外調機"

    ''' <summary>
    ''' すべての室外機データに代表機データを設定します。
    ''' </summary>
    ''' <param name="fou"></param>
    ''' <returns>室外機データの数を更新した場合trueを返す</returns>
    Public Function SetTypicalFixedOutdoorUnit(fou As FixedOutdoorUnit) As Boolean

        ' Returns False for a null unit or an empty outdoor-unit list, and leaves the list
        ' unchanged in both cases.
        Dim result As Boolean = False

        If fou Is Nothing Then
            Return result
        End If

        If Me._outdoorUnits.Any = False Then
            Return result
        End If

        'もともと外調機フラグがONだったかどうかで処理を分岐
        If fou.SetFlag Then

            ' Turning the flag on when no unit was set before counts as a change, so the result is
            ' True.
            If _setOutdoorUnit Is Nothing Then
                result = True
            End If
            _setOutdoorUnit = fou

            '外調機がある場合

            'まず固定室外１の情報を設定
            If Me._outdoorUnits.Any Then
                ' Slot 0 always takes SetUnit1; the later slots follow from SetUnit2 to SetUnit5.
                Dim ou As OutdoorUnit = Me._outdoorUnits.ItemAt(0)
                ou.Master = fou.SetUnit1
                ou.MasterDivision = fou.SetUnit1.Division
            Else
                Dim ou As OutdoorUnit = Me._outdoorUnits.Add()
                ou.Master = fou.SetUnit1
                ou.MasterDivision = fou.SetUnit1.Division
            End If

            ' For slot outC, a missing SetUnitN trims the list down to outC items. Otherwise it
            ' overwrites the unit at outC, or appends one if the list is too short. Only an append
            ' sets the result to True. Example: three units with SetUnit2 Nothing removes indexes
            ' 2 and 1, leaving one unit.
            Dim outC As Integer = 1

            If fou.SetUnit2 Is Nothing Then
                For i = Me._outdoorUnits.Count - 1 To outC Step -1
                    Me._outdoorUnits.RemoveAt(i)
                Next
            Else
                If Me._outdoorUnits.Count < outC + 1 Then
                    Dim ou As OutdoorUnit = Me._outdoorUnits.Add
                    ou.Master = fou.SetUnit2
                    ou.MasterDivision = fou.SetUnit2.Division
                    result = True
                Else
                    Dim ou As OutdoorUnit = Me._outdoorUnits.ItemAt(outC)
                    ou.Master = fou.SetUnit2
                    ou.MasterDivision = fou.SetUnit2.Division
                End If
            End If

            outC += 1
            If fou.SetUnit3 Is Nothing Then
                For i = Me._outdoorUnits.Count - 1 To outC Step -1
                    Me._outdoorUnits.RemoveAt(i)
                Next
            Else
                If Me._outdoorUnits.Count < outC + 1 Then
                    Dim ou As OutdoorUnit = Me._outdoorUnits.Add
                    ou.Master = fou.SetUnit3
                    ou.MasterDivision = fou.SetUnit3.Division
                    result = True
                Else
                    Dim ou As OutdoorUnit = Me._outdoorUnits.ItemAt(outC)
                    ou.Master = fou.SetUnit3
                    ou.MasterDivision = fou.SetUnit3.Division
                End If
            End If

            outC += 1
            If fou.SetUnit4 Is Nothing Then
                For i = Me._outdoorUnits.Count - 1 To outC Step -1
                    Me._outdoorUnits.RemoveAt(i)
                Next
            Else
                If Me._outdoorUnits.Count < outC + 1 Then
                    Dim ou As OutdoorUnit = Me._outdoorUnits.Add
                    ou.Master = fou.SetUnit4
                    ou.MasterDivision = fou.SetUnit4.Division
                    result = True
                Else
                    Dim ou As OutdoorUnit = Me._outdoorUnits.ItemAt(outC)
                    ou.Master = fou.SetUnit4
                    ou.MasterDivision = fou.SetUnit4.Division
                End If
            End If

            outC += 1
            If fou.SetUnit5 Is Nothing Then
                For i = Me._outdoorUnits.Count - 1 To outC Step -1
                    Me._outdoorUnits.RemoveAt(i)
                Next
            Else
                If Me._outdoorUnits.Count < outC + 1 Then
                    Dim ou As OutdoorUnit = Me._outdoorUnits.Add
                    ou.Master = fou.SetUnit5
                    ou.MasterDivision = fou.SetUnit5.Division
                    result = True
                Else
                    Dim ou As OutdoorUnit = Me._outdoorUnits.ItemAt(outC)
                    ou.Master = fou.SetUnit5
                    ou.MasterDivision = fou.SetUnit5.Division
                End If
            End If

        Else

            ' Turning the flag off reports a change only if a set unit was stored before; the
            ' stored unit is then cleared.
            If Not Me.SetOutdoorUnit Is Nothing Then
                result = True
            End If

            Me.SetOutdoorUnit = Nothing

            '先頭の室外機だけ残し、あとは削除
            For i = Me._outdoorUnits.Count - 1 To 1 Step -1
                Me._outdoorUnits.RemoveAt(i)
            Next

            ' The first remaining unit takes the fixed unit itself as its master. If no unit
            ' remains, the result is forced to False.
            If Me.OutdoorUnits.Any Then
                Dim ou As OutdoorUnit = Me._outdoorUnits.First
                ou.Master = fou
                ou.MasterDivision = fou.Division
            Else
                result = False
            End If
        End If

        Return result

    End Function

    ''' <summary>
    ''' 設定された代表機を取得します（複数台の場合は1台目を取得）
    ''' </summary>
    ''' <returns></returns>
    Public Function GetTypicalFixedOutdoorUnit() As FixedOutdoorUnit

        Return GetSystemOuMaster()

    End Function

    ''' <summary>
    ''' 系統自動電力計算用（一覧）
    ''' </summary>
    ''' <returns></returns>
    Public Function GetOutdoorUnitPI(correct As Decimal, isHeating As Boolean, Optional ByRef ratedValue As Decimal = Nothing) As Decimal

        ' Returns 0 when there is no performance data or when correct is zero or below. The last
        ' guard also protects the divisions below.
        Dim result As Decimal = 0

        If FixedDatas.PerformanceData.Any = False Then
            Return result
        End If

        If correct <= 0 Then
            Return 0
        End If

        ' In the 1:1 air-handler case, the power comes from performance data at the air-handler
        ' temperature. For cooling the outdoor value is the design cooling DB; for heating it is
        ' the design heating WB.
        If IsAHU1on1Connect() Then

            '●下記条件
            ' ・系統除外でない
            ' ・外調機の台数に対する接続が1:1の状態で、AHUL1N1条件

            ' 運転性能データは、暖房か冷房、外気温度条件は外調機設定時の温度、室内(WB)は設計条件の冷房(WB)・暖房(WB)をそれぞれ使用すること。
            Dim cooling_heating As Integer = 0 '0 cooling 1 heating 
            Dim db As Decimal = Me.OuterDesignCondition.DB.Cooling
            If isHeating Then
                cooling_heating = 1
                db = Me.OuterDesignCondition.WB.Heating
            End If

            Dim ahu_temp As Decimal = Me.AhuTevaTemperature '外調機温度
            Dim ahu_capacity As Decimal = Me.AhuRequireCooling '外加能力
            If isHeating Then
                ahu_capacity = Me.AhuRequireHeating
            End If

            ' AHU負荷率
            Dim temp_rate As Decimal = 0

            If correct > 0 Then
                ' Load ratio is the required air-handler capacity over the corrected capacity,
                ' capped at 1. Example: 10 over 20 gives 0.5, and 25 over 20 gives 1. A ratio of
                ' zero or below returns 0 and leaves ratedValue untouched.
                temp_rate = ahu_capacity / correct
            End If

            If temp_rate > 1 Then
                temp_rate = 1
            ElseIf temp_rate <= 0 Then
                Return result
            End If

            Dim oukey As Integer = GetTypicalFixedOutdoorUnit().Key
            Dim performance = FixedDatas.PerformanceData.GetPerformanceDataValue(cooling_heating, oukey, ahu_temp, db, 100)

            If performance IsNot Nothing Then
                ' The second element of the performance result is the rated input: the return
                ' value scales it by the load ratio, while ratedValue receives it unscaled.
                result = performance(1) * temp_rate
                ratedValue = performance(1)
            End If


        Else
            '●それ以外
            Dim TotalRoom As Decimal = 0
            ' Otherwise the ratio is the summed indoor-unit requirement for the chosen season over
            ' correct. Example: total 15 and correct 20 gives 0.75 times the seasonal power input.
            For Each data As IndoorUnit In IndoorUnits
                If isHeating Then
                    TotalRoom += data.RequiredHeating
                Else
                    TotalRoom += data.RequiredCooling
                End If
            Next

            Dim rate As Decimal = TotalRoom / correct
            If rate > 1 Then
                rate = 1
            ElseIf rate <= 0 Then
                Return result
            End If

            ' The actual outdoor-unit power input comes from the seasonal consumption calculator
            ' for the season asked for, and ratedValue receives that unscaled value.
            Dim spc As New CalSPC(Document.SeasonalPowerConsumption, False, Me)
            Dim pi As Decimal = 0
            If isHeating Then
                pi = spc.CalActualPowerInputReportOUHeating()
            Else
                pi = spc.CalActualPowerInputReportOUCooling()
            End If

            result = pi * rate

            ratedValue = pi

        End If

        Return result

    End Function

#End Region

#Region "平面図でデータのクリック等をハンドルするデリゲート"

    ''' <summary>
    ''' SearchSdoShape()のラッパー
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="searchPt"></param>
    ''' <param name="layerKey"></param>
    ''' <param name="shapeType"></param>
    ''' <param name="startShape"></param>
    ''' <param name="permitted"></param>
    ''' <returns></returns>
    Public Function SearchSdoShapeEx(page As Belnedex.DrawingObjects.SdoPage, searchPt As Belnedex.DrawingObjects.SdoPoint, Optional ByVal layerKey As ReservedLayerKeys = ReservedLayerKeys.None, Optional ByVal shapeType As SdoShapeTypes = Nothing, Optional ByVal startShape As SdoShape = Nothing, Optional ByVal permitted As Double = 1.0) As SdoShape

        'SdoShape非選択
        Dim shape As SdoShape = Nothing
        Try
            ' A failed first search is swallowed and leaves shape as Nothing, so the method
            ' returns Nothing instead of throwing.
            shape = page.Shapes.Search(searchPt, startShape, permitted)
        Catch ex As Exception

        End Try

        'SdoShapeが選択された場合、クリックYポイントが存在する場合
        While shape IsNot Nothing

            'ヒットされたデータがキャンセル以外の場合
            If layerKey = ReservedLayerKeys.None Or shape.LayerKey = ConvertToActiveFloorLayerKey(CInt(layerKey)) Then
                ' A shapeType left at its default accepts any shape type. A hit that fails either
                ' filter moves the search on to the next shape.
                If shapeType = Nothing Or shape.ShapeType = shapeType Then
                    Exit While
                End If
            End If

            Try
                ' Each new search starts after the last hit, so hits are checked in turn until one
                ' passes or none remain. A search error ends the loop with Nothing.
                shape = page.Shapes.Search(searchPt, shape, permitted)
            Catch ex As Exception
                shape = Nothing
            End Try

        End While

        Return shape

    End Function

#End Region

End Class
