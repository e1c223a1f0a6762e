' Draws the automatic power-supply wiring for the outdoor units on one floor: supply boxes, feed
' lines with tick marks, a branch into each unit, optional active filter boxes, and a block of
' supply text. drawOutdoorSupply first picks the unit list (the whole system or one large PAC
' position) from the _ts field, and it stops if no unit sits on the requested floor. When
' ts.OuWireLinkCheck is set, it draws one box whose line chains from one attachment point to the
' next for 2 to 4 units, and then returns. Otherwise it spreads one branch point per unit across
' the first unit's shape. All branches are fed from one shared box when a power supply unit or
' branch kit is attached; if not, each unit gets its own box. Locals such as actYPoint, FRX,
' minBOXX and minVLX are filled while the branches are drawn and then read to place the filter
' label and the supply text, so the branch drawing must come before those final steps.
Imports VALVIRIO.SystemDrawing.Model.StaticShape
Imports Belnedex.DrawingObjects
Imports System.Math
Imports System.Linq
Imports MultiLanguageUtility

Partial Public Class AutoPowerSupply
    Inherits AutoWiring

    ''' <summary>
    ''' Draws on the given layer for floorKey only. lPACSysPos selects a large PAC sub-system and is
    ''' also passed to the option counts. The unit list and option counts come from the _ts field,
    ''' while the chaining flag, the LC/RAC checks and the phase master come from the ts argument.
    ''' </summary>
    Sub drawOutdoorSupply(ByVal layer As GlobalModule.ReservedLayerKeys, _
                          ByVal floorKey As Integer, _
                          ByVal ts As TubingSystem,
                          Optional ByVal lPACSysPos As GlobalModule.LargePACSysPos = GlobalModule.LargePACSysPos.none)
        '自動配電作成 外部機器供給対応
        Dim ou As OutdoorUnits = _ts.OutdoorUnits
        ' Only a large PAC system with a position other than none switches lists; a position given
        ' for a normal system is ignored here.
        If (_ts.isLargePAC AndAlso lPACSysPos <> GlobalModule.LargePACSysPos.none) Then
            ou = _ts.LargePACUnits(lPACSysPos).Units
        End If
        ' A deferred LINQ query over this list for units placed on the requested floor; each
        ' outdoors.First or Any call below runs it again.
        Dim outdoors = From outdoor As OutdoorUnit In ou Where outdoor.FloorKey = floorKey
        ' No unit on this floor, so no box, line or text is produced.
        If Not (outdoors.Any) Then Return

        Dim color As Color = Color.Purple
        ' The count comes from the whole list, not the floor-filtered query, and it drives every
        ' layout choice below.
        Dim OUC As Integer = ou.Count


        ' The reference pin is taken from the first unit of the whole list. Its Y sets the
        ' placement of boxes and text, and its X anchors the feed-line ends.
        Dim OUPoint As Point = CType(ou.First.Shape, SdoShape).Pin.ToPoint
        '電源供給線が分散しないようにする
        If ts.OuWireLinkCheck Then
            Select Case OUC
                ' With no units or a single unit, nothing is drawn in chained mode.
                Case 0
                    Return
                Case 1
                    Return
                ' Two units share the first shape, and the attachment points sit one third of its
                ' width on either side of its pin. Example: width 60 and pin X 100 give leftAuto
                ' 80, rightAuto 120 and a box at X 50.
                Case 2
                    ''COXのＰＣ計算時自動配管と重複するため
                    Dim AutoWays As Double = CType(outdoors.First.Shape, SdoShape).Width / 3
                    Dim leftAuto As Double = CType(outdoors.First.Shape, SdoShape).Pin.X - AutoWays
                    Dim rightAuto As Double = CType(outdoors.First.Shape, SdoShape).Pin.X + AutoWays
                    ' The box point lies 30 left of the left attachment point and 55 from the pin
                    ' Y; the lead lines and the text are measured from here.
                    Dim vp1 As New SdoPoint(leftAuto - 30, OUPoint.Y + 55)                '左下の電源箱左点座標
                    Dim line1 As SdoPolylineShape = Nothing
                    ' OUY is where lines touch the unit, a third of its height from the pin. OUY2
                    ' is the level of the horizontal run between attachment points.
                    Dim OUY As Double = OUPoint.Y + CType(outdoors.First.Shape, SdoShape).Height / 3
                    Dim OUY2 As Double = OUPoint.Y + 55
                    Dim OULineh As Double = 15

                    '電源供給の開始位置.
                    Dim boxOffsetX As Integer = MoveMFSOffsetX
                    Dim boxOffsetY As Integer = 5
                    '左余長線
                    drawingPowerSupplyBox(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, vp1.ToPoint, floorKey, False)                        'BOX描画
                    ' Incoming lead from the left side of the box out to 50 left of the box point.
                    ' Its two returned vertexes give the midpoint used to place the tick marks.
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, vp1.X - boxOffsetX, vp1.Y, vp1.X - 50, vp1.Y, floorKey, Nothing)
                    '左縦線と室外器の間のギザギザリイン
                    Dim decolationpoint As New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 5, vp1.Y)
                    ' Each tick is a 45° stroke. decoX and decoY both equal 4·sin45 ≈ 2.83, so a
                    ' stroke spans about 5.7 in X and in Y around its centre.
                    Dim rad As Double = PI / 4
                    Dim decoLen As Integer = 4
                    Dim decoX As Double = Sin(rad) * decoLen
                    Dim decoY As Double = Cos(rad) * decoLen
                    ' Three ticks, starting 5 right of the line midpoint and moving 4 left each
                    ' time.
                    For i = 0 To 2
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next

                    '左下の電源箱から縦線
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, vp1.X + boxOffsetX, vp1.Y, leftAuto, vp1.Y, floorKey, Nothing)
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, leftAuto, vp1.Y, leftAuto, OUY, floorKey, outdoors.First.Shape)

                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, leftAuto, OUY, leftAuto + OULineh, OUY2, floorKey, outdoors.First.Shape)
                    ' Horizontal run to the right attachment point; the vertexes it returns place
                    ' the next set of ticks.
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, leftAuto + OULineh, OUY2, rightAuto, OUY2, floorKey, Nothing)

                    decolationpoint = New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 5, OUY2)
                    For i = 0 To 2
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next

                    ' Closing segment from the run into the unit at the right attachment point.
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, rightAuto, OUY2, rightAuto, OUY, floorKey, outdoors.First.Shape)

                    ' The supply text is centered 60 left of the box point and 5 off its row,
                    ' using the master of the floor's first unit.
                    Dim outsidetextx As Double = vp1.X - 60
                    Dim outsidetexty As Double = vp1.Y + boxOffsetY
                    drawPowerSupplyText(TubingSystem.PowerBaseData.ColorType.特殊, CInt(outsidetextx), CInt(outsidetexty), getOutdoorSupplyText(outdoors.First.Master, Nothing), layer, color, floorKey, SdoShapePinTypes.CenterMiddle, False, 0)

                ' Three units: the same chain as two units plus a centre stop at the pin X, with
                ' the run at pin Y + 38 and a 10-wide slanted step.
                Case 3
                    ''COXのＰＣ計算時自動配管と重複するため
                    Dim AutoWaysOffset As Double = CType(outdoors.First.Shape, SdoShape).Width / 3
                    Dim leftAuto As Double = CType(outdoors.First.Shape, SdoShape).Pin.X - AutoWaysOffset
                    Dim centerAuto As Double = CType(outdoors.First.Shape, SdoShape).Pin.X
                    Dim rightAuto As Double = CType(outdoors.First.Shape, SdoShape).Pin.X + AutoWaysOffset
                    Dim vp1 As New SdoPoint(leftAuto - 30, OUPoint.Y + 55)                '左下の電源箱左点座標
                    Dim line1 As SdoPolylineShape = Nothing
                    Dim OUY As Double = OUPoint.Y + CType(outdoors.First.Shape, SdoShape).Height / 3
                    Dim OUY2 As Double = OUPoint.Y + 38
                    Dim OULineh As Double = 10

                    '電源供給の開始位置.
                    Dim boxOffsetX As Integer = MoveMFSOffsetX
                    Dim boxOffsetY As Integer = 5
                    '左余長線
                    drawingPowerSupplyBox(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, vp1.ToPoint, floorKey, False)                        'BOX描画
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, vp1.X - boxOffsetX, vp1.Y, vp1.X - 50, vp1.Y, floorKey, Nothing)
                    '左縦線と室外器の間のギザギザリイン
                    Dim decolationpoint As New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 5, vp1.Y)
                    Dim rad As Double = PI / 4
                    Dim decoLen As Integer = 4
                    Dim decoX As Double = Sin(rad) * decoLen
                    Dim decoY As Double = Cos(rad) * decoLen
                    For i = 0 To 2
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next

                    '左下の電源箱から縦線
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, vp1.X + boxOffsetX, vp1.Y, leftAuto, vp1.Y, floorKey, Nothing)
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, leftAuto, vp1.Y, leftAuto, OUY, floorKey, outdoors.First.Shape)

                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, leftAuto, OUY, leftAuto + OULineh, OUY2, floorKey, outdoors.First.Shape)
                    ' First span ends at the centre stop; its own ticks are placed from its
                    ' vertexes.
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, leftAuto + OULineh, OUY2, centerAuto, OUY2, floorKey, Nothing)

                    decolationpoint = New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 5, OUY2)
                    For i = 0 To 2
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next

                    ' At the centre stop the line dips into the unit and climbs back with the
                    ' slanted step before continuing right.
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, centerAuto, OUY2, centerAuto, OUY, floorKey, outdoors.First.Shape)
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, centerAuto, OUY, centerAuto + OULineh, OUY2, floorKey, outdoors.First.Shape)

                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, centerAuto + OULineh, OUY2, rightAuto, OUY2, floorKey, Nothing)

                    decolationpoint = New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 5, OUY2)
                    For i = 0 To 2
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next

                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, rightAuto, OUY2, rightAuto, OUY, floorKey, outdoors.First.Shape)

                    Dim outsidetextx As Double = vp1.X - 60
                    Dim outsidetexty As Double = vp1.Y + boxOffsetY
                    drawPowerSupplyText(TubingSystem.PowerBaseData.ColorType.特殊, CInt(outsidetextx), CInt(outsidetexty), getOutdoorSupplyText(outdoors.First.Master, Nothing), layer, color, floorKey, SdoShapePinTypes.CenterMiddle, False, 0)

                ' Four units: attachment points span the shape width minus 5 at each end, split
                ' into thirds. Example: width 80 and pin X 100 give stops at 65, 88.33, 111.67 and
                ' 135.
                Case 4
                    Dim OUForeachAuto As Double = CType(outdoors.First.Shape, SdoShape).Width / 2
                    Dim OUForeachAutoRC As Double = 5
                    Dim leftAuto As Double = CType(outdoors.First.Shape, SdoShape).Pin.X - OUForeachAuto + OUForeachAutoRC
                    Dim rightAuto As Double = CType(outdoors.First.Shape, SdoShape).Pin.X + OUForeachAuto - OUForeachAutoRC
                    Dim centerAuto As Double = (rightAuto - leftAuto) / 3
                    Dim T1center As Double = leftAuto + centerAuto
                    Dim T2center As Double = T1center + centerAuto
                    Dim vp1 As New SdoPoint(leftAuto - 30, OUPoint.Y + 55)                '左下の電源箱左点座標
                    Dim line1 As SdoPolylineShape = Nothing
                    Dim OUY As Double = OUPoint.Y + CType(outdoors.First.Shape, SdoShape).Height / 3
                    ' The run level is pin Y + 33 and the slanted step is 8 wide.
                    Dim OUY2 As Double = OUPoint.Y + 33
                    Dim OUYOffset As Double = 8

                    '電源供給の開始位置.
                    Dim boxOffsetX As Integer = MoveMFSOffsetX
                    Dim boxOffsetY As Integer = 5
                    '左余長線
                    drawingPowerSupplyBox(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, vp1.ToPoint, floorKey, False)                        'BOX描画
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, vp1.X - boxOffsetX, vp1.Y, vp1.X - 50, vp1.Y, floorKey, Nothing)
                    '左縦線と室外器の間のギザギザリイン
                    Dim decolationpoint As New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 5, vp1.Y)
                    Dim rad As Double = PI / 4
                    Dim decoLen As Integer = 4
                    Dim decoX As Double = Sin(rad) * decoLen
                    Dim decoY As Double = Cos(rad) * decoLen
                    For i = 0 To 2
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next

                    '左下の電源箱から縦線
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, vp1.X + boxOffsetX, vp1.Y, leftAuto, vp1.Y, floorKey, Nothing)
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, leftAuto, vp1.Y, leftAuto, OUY, floorKey, outdoors.First.Shape)

                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, leftAuto, OUY, leftAuto + OUYOffset, OUY2, floorKey, outdoors.First.Shape)
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, leftAuto + OUYOffset, OUY2, T1center, OUY2, floorKey, Nothing)

                    decolationpoint = New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 5, OUY2)
                    For i = 0 To 2
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next

                    ' At each inner stop the line dips into the unit and comes back out, so each
                    ' span between stops is its own horizontal segment with its own ticks.
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, T1center, OUY2, T1center, OUY, floorKey, outdoors.First.Shape)
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, T1center, OUY, T1center + OUYOffset, OUY2, floorKey, outdoors.First.Shape)

                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, T1center + OUYOffset, OUY2, T2center, OUY2, floorKey, Nothing)

                    decolationpoint = New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 5, OUY2)
                    For i = 0 To 2
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next

                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, T2center, OUY2, T2center, OUY, floorKey, outdoors.First.Shape)
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, T2center, OUY, T2center + OUYOffset, OUY2, floorKey, outdoors.First.Shape)
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, T2center + OUYOffset, OUY2, rightAuto, OUY2, floorKey, Nothing)

                    decolationpoint = New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 5, OUY2)
                    For i = 0 To 2
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next

                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, rightAuto, OUY2, rightAuto, OUY, floorKey, outdoors.First.Shape)

                    Dim outsidetextx As Double = vp1.X - 60
                    Dim outsidetexty As Double = vp1.Y + boxOffsetY
                    drawPowerSupplyText(TubingSystem.PowerBaseData.ColorType.特殊, CInt(outsidetextx), CInt(outsidetexty), getOutdoorSupplyText(outdoors.First.Master, Nothing), layer, color, floorKey, SdoShapePinTypes.CenterMiddle, False, 0)
                ' Five or more units draw nothing in chained mode but still reach the Return.
                Case Else

            End Select
            Return
        End If

        ' Branch X positions keyed by index 0 to OUC−1. Only counts 1 to 5 get entries, and the
        ' code below reads x(i) and x.Values for indexes up to OUC−1.
        Dim x As New Dictionary(Of Integer, Double)
        Dim OUZoneWidth As Double = CType(outdoors.First.Shape, SdoShape).Width
        If OUZoneWidth > 80 Then OUZoneWidth = 80 ' 幅が広すぎる室外はエリアを 80 に制限する
        ' Positions are spread symmetrically around the first unit's pin X over the capped width.
        ' Example with width 80: two units at ±20, three at 0 and ±26.67, four at ±10 and ±30,
        ' five at 0, ±16 and ±32.
        Select Case OUC
            Case 1
                'ここでxのサイズを決定できる.
                x.Add(0, CType(outdoors.First.Shape, SdoShape).Pin.X)
            Case 2
                Dim OUHalfPoint As Double = OUZoneWidth / 4
                x.Add(0, CType(outdoors.First.Shape, SdoShape).Pin.X + OUHalfPoint)
                x.Add(1, CType(outdoors.First.Shape, SdoShape).Pin.X - OUHalfPoint)
            Case 3
                Dim OUHalfPoint As Double = OUZoneWidth / 6
                x.Add(0, CType(outdoors.First.Shape, SdoShape).Pin.X)
                x.Add(1, CType(outdoors.First.Shape, SdoShape).Pin.X - OUHalfPoint * 2)
                x.Add(2, CType(outdoors.First.Shape, SdoShape).Pin.X + OUHalfPoint * 2)
            Case 4
                Dim OUHalfPoint As Double = OUZoneWidth / 8
                ' Keys for four units are not in left-to-right order (−1, −3, +1, +3 eighths). The
                ' shared-feed path sorts by value, while the per-unit path follows key order.
                x.Add(0, CType(outdoors.First.Shape, SdoShape).Pin.X - OUHalfPoint)
                x.Add(1, CType(outdoors.First.Shape, SdoShape).Pin.X - OUHalfPoint * 3)
                x.Add(2, CType(outdoors.First.Shape, SdoShape).Pin.X + OUHalfPoint)
                x.Add(3, CType(outdoors.First.Shape, SdoShape).Pin.X + OUHalfPoint * 3)
            Case 5
                'ここでxのサイズを決定できる.
                Dim OUHalfPoint As Double = OUZoneWidth / 10
                x.Add(0, CType(outdoors.First.Shape, SdoShape).Pin.X)
                x.Add(1, CType(outdoors.First.Shape, SdoShape).Pin.X - OUHalfPoint * 2)
                x.Add(2, CType(outdoors.First.Shape, SdoShape).Pin.X + OUHalfPoint * 2)
                x.Add(3, CType(outdoors.First.Shape, SdoShape).Pin.X - OUHalfPoint * 4)
                x.Add(4, CType(outdoors.First.Shape, SdoShape).Pin.X + OUHalfPoint * 4)
        End Select
        ' Counts of options attached for this system position decide which layout and which notes
        ' are drawn.
        Dim powerSupplyUnitCount As Integer = _ts.GetAttachOUOption2Count(GlobalModule.OuOptionCategory.Power_supply_unit, lPACSysPos)
        Dim powerSupplyBranchCount As Integer = _ts.GetAttachOUOption2Count(GlobalModule.OuOptionCategory.Power_supply_wiring_branch_kit, lPACSysPos)
        Dim activeFilterUnitCount As Integer = _ts.GetAttachOUOption2Count(GlobalModule.OuOptionCategory.Active_filter, lPACSysPos)
        ' If with Nothing and 1 converts to False and True. A single shared feed box is used when
        ' a power supply unit or a branch kit is attached.
        Dim hasVerticalBranch As Boolean = If(powerSupplyBranchCount <= 0 AndAlso powerSupplyUnitCount <= 0, Nothing, 1)
        ' True when there is a shared feed or at least one active filter; it controls the extra
        ' notes and bracket lines at the end.
        Dim hasActiveFilter As Boolean = If(hasVerticalBranch = False AndAlso activeFilterUnitCount <= 0, Nothing, 1)

        ' actCount counts the filter boxes already drawn and caps them at activeFilterUnitCount,
        ' so filters go to the first branches in drawing order.
        Dim actCount As Integer = 0
        ' −1 means unset. The first branch that gets a filter fixes this row, so every filter box
        ' lines up on the same Y.
        Dim actYPoint As Integer = -1
        ' The filter box is 5 by 10; FLCenter is its half-size, used to center a box on a branch
        ' line.
        Dim FL As New SdoPoint(5, 10)
        Dim FLCenter As New SdoPoint(FL.X / 2, FL.Y / 2)
        ' −1000 marks "not yet set" and is tested as < −200. FRX keeps the first branch point,
        ' while FREndX is overwritten with each later one.
        Dim FRX As New SdoPoint(-1000, -1000)
        Dim FREndX As New SdoPoint(0, 0)

        ' In the shared-feed path this receives the box row Y, which later becomes the supply text
        ' row.
        Dim minVLX As Integer = 0
        ' Leftmost box edge seen so far. It starts high so the first box replaces it, and the
        ' supply text is placed 10 to its left.
        Dim minBOXX As Integer = 9999
        ' Set to the reference pin only in the per-unit filter path, where it anchors the text
        ' row.
        Dim minBOXP As New SdoPoint
        Dim powerBoxSize As Integer = 15

        Dim firstOuShape = ou.First.Shape
        ' Half the first unit's height, or 0 when that unit has no shape. Filter rows are centered
        ' halfway between the branch row and the pin Y plus this value.
        Dim OSSH As Double = If(firstOuShape Is Nothing, 0, CType(firstOuShape, SdoShape).Height / 2)

        ' Shared feed: one box to the left of the leftmost branch, with one horizontal branch row
        ' per unit fanned across the box height.
        If hasVerticalBranch = True Then
            ' The leftmost branch X sets where the shared box goes.
            Dim minOSX As Double = x.Values.Min
            Dim minOSP As New SdoPoint(minOSX, OUPoint.Y)
            powerBoxSize = 10

            ' The box sits 40 left of the leftmost branch and 60 from the pin Y, pulled back 7 for
            ' each unit above two. Example: five units place it at pin Y + 39.
            Dim tp As New SdoPoint(minOSP.X, minOSP.Y + 60)
            tp.X -= 40
            If OUC >= 3 Then
                tp.Y -= (OUC - 2) * 7
            End If
            minVLX = CType(tp.Y, Integer)
            Dim line1 As SdoPolylineShape = Nothing

            ' Branches are visited left to right, so filters go to the leftmost units and FRX
            ' holds the leftmost point.
            Dim xvList = (From item In x Order By item.Value)
            Dim BoxXOffset As Double = 20
            ' Drawn with True, where the chained and per-unit boxes pass False. Its left edge is
            ' taken as tp.X − 20.
            drawingPowerSupplyBox(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, tp.ToPoint, floorKey, True)        'BOX描画
            minBOXX = CType(tp.X - BoxXOffset, Integer)
            For i = 0 To OUC - 1
                Dim item As KeyValuePair(Of Integer, Double) = xvList(i)
                minOSP = New SdoPoint(item.Value, OUPoint.Y)
                ' LC and RAC systems shift the unit attachment point 10 in X and in Y.
                If ts.IsLC OrElse ts.IsRAC Then
                    minOSP.Y += 10
                    minOSP.X -= 10
                End If

                ' vzone spreads the branch rows from tp.Y − 5 to tp.Y + 5 (box size 10). Example:
                ' three units give vzone 0, 5 and 10, so rows at −5, 0 and +5; a single unit stays
                ' on tp.Y.
                Dim vzone As Double = powerBoxSize / 2
                If OUC >= 2 Then
                    vzone = ((i / (OUC - 1)) * powerBoxSize)
                End If

                If FRX.X < -200 Then
                    FRX.X = minOSP.X
                End If
                FREndX.X = minOSP.X
                ' Filtered branch: a row out to the branch X, a vertical to the filter box, then a
                ' line from the filter box into the unit.
                If actCount < activeFilterUnitCount Then
                    Dim y2 As Double = tp.Y - powerBoxSize / 2.0 + vzone
                    ' h2 is half the distance from the branch row to the pin Y plus OSSH, so y2 +
                    ' h2 is their midpoint. The filter is centered there, but only the first
                    ' filtered branch sets actYPoint.
                    Dim h2 As Double = (minOSP.Y + OSSH - y2) / 2.0                '電源箱枝数に合わせた高さを求める.
                    If actYPoint < 0 Then
                        actYPoint = CType(y2 + h2 - FLCenter.Y, Integer)                       '基準座標を求める.
                    End If
                    ' The filter box is centered on the branch X and spans actYPoint to actYPoint
                    ' + FL.Y.
                    Dim filterLowerLeft As New SdoPoint(minOSP.X - FLCenter.X, actYPoint)      '電源箱座標.
                    drawingActiveFilterBox(layer, color, filterLowerLeft.X, filterLowerLeft.Y, filterLowerLeft.X + FL.X, filterLowerLeft.Y + FL.Y, floorKey)

                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, tp.X + BoxXOffset, tp.Y - powerBoxSize / 2 + vzone, minOSP.X, tp.Y - powerBoxSize / 2 + vzone, floorKey, Nothing)
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, minOSP.X, tp.Y - powerBoxSize / 2 + vzone, minOSP.X, filterLowerLeft.Y + FL.Y, floorKey, Nothing)

                    ' Vertex 1 is the branch end of the row; its Y is kept as the first and as the
                    ' latest branch row.
                    If FRX.Y < -200 Then
                        FRX.Y = line1.Vertexes.Item(1).Y
                    End If
                    FREndX.Y = line1.Vertexes.Item(1).Y

                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, minOSP.X, filterLowerLeft.Y, minOSP.X, minOSP.Y, floorKey, outdoors.First.Shape)
                    actCount += 1                           '電源箱描画枝数を増やす.
                Else
                    ' Unfiltered branch: a row out to the branch X and one vertical into the unit.
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, tp.X + BoxXOffset, tp.Y - powerBoxSize / 2 + vzone, minOSP.X, tp.Y - powerBoxSize / 2 + vzone, floorKey, Nothing)

                    If FRX.Y < -200 Then
                        FRX.Y = line1.Vertexes.Item(1).Y
                    End If
                    FREndX.Y = line1.Vertexes.Item(1).Y

                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, minOSP.X, tp.Y - powerBoxSize / 2 + vzone, minOSP.X, minOSP.Y, floorKey, outdoors.First.Shape)
                End If

            Next
            ' Feed line from the box's left edge out to 100 plus MoveMFSOffsetX left of the
            ' reference pin, along the box row.
            line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, tp.X - BoxXOffset, tp.Y, OUPoint.X - 100 - MoveMFSOffsetX, tp.Y, floorKey, Nothing)
            Dim decolationpoint As New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 10, tp.Y)
            ' Ticks shift 2 left for each unit above two, or 2 right for a single unit.
            decolationpoint.X -= ((OUC - 2) * 2)
            Dim rad As Double = PI / 4
            Dim decoLen As Integer = 4
            Dim decoX As Double = Sin(rad) * decoLen
            Dim decoY As Double = Cos(rad) * decoLen
            ' decoLoopNum is the last loop index, so 4 draws five ticks. Single phase drops this
            ' to three, and NonuseNewtralPoint removes one more, giving 5, 4, 3 or 2 ticks.
            Dim decoLoopNum As Integer = 4
            '相に応じて、短い横の点を減らす。
            Dim ou_Master As FixedOutdoorUnit = Nothing
            ' The system's set outdoor unit decides the phase when present; otherwise the master
            ' of the floor's first unit does.
            If Not ts.SetOutdoorUnit Is Nothing Then
                ou_Master = ts.SetOutdoorUnit
            Else
                ou_Master = outdoors.First.Master
            End If
            If (ou_Master.Phase = 1) Then
                decoLoopNum = 2
            End If
            If (ou_Master.NonuseNewtralPoint) Then
                decoLoopNum -= 1
            End If
            For i = 0 To decoLoopNum
                drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                decolationpoint.X -= 4
            Next
        Else
            ' No shared feed: each unit gets its own box and feed line, looping by key index
            ' rather than by sorted position.
            For i = 0 To OUC - 1

                ' With filters, the branch X is recomputed as equal slots across the capped width
                ' instead of using x(i).
                If activeFilterUnitCount > 0 Then
                    minBOXP = New SdoPoint(OUPoint.X, OUPoint.Y)
                    Dim nminOSP As New SdoPoint(x(i), OUPoint.Y)
                    '! SP-4050 対応
                    Dim psv As Double = OUPoint.X - OUZoneWidth / 2
                    Dim ib As Double = OUZoneWidth / (OUC * 2)
                    nminOSP.X = psv + ib * (i * 2 + 1)

                    ' Boxes start 60 left of the pin and 55 from its Y, then step right by 50/OUC
                    ' and 15 further per unit, pulled back 7 for each unit above two. Example: two
                    ' units give boxes at (pin X − 60, Y + 55) and (pin X − 35, Y + 70).
                    Dim npCenter As New SdoPoint(OUPoint.X - 60, nminOSP.Y)
                    Dim BorderX As Double = 50 / OUC
                    npCenter.X += CType(BorderX * i, Double)
                    npCenter.Y += 55 + 15 * i
                    If OUC >= 3 Then
                        npCenter.Y -= (OUC - 2) * 7
                    End If
                    Dim line1 As SdoPolylineShape = Nothing
                    Dim lineXOffset As Double = 20
                    drawingPowerSupplyBox(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, npCenter.ToPoint, floorKey, False)
                    ' Tracks the leftmost box edge (centre − 20) for placing the supply text.
                    If minBOXX > CType(npCenter.X - lineXOffset, Integer) Then
                        minBOXX = CType(npCenter.X - lineXOffset, Integer)
                    End If
                    ' Half the distance from this box's row to the unit's pin Y plus OSSH; only
                    ' the first unit's value fixes actYPoint.
                    Dim vzone As Double = ((nminOSP.Y + OSSH - npCenter.Y) / 2)                       '電源箱枝数に合わせた高さを求める.
                    If actYPoint < 0 Then
                        actYPoint = CType(npCenter.Y + vzone - FLCenter.Y, Integer)
                    End If
                    If FRX.X < -200 Then
                        FRX.X = nminOSP.X
                    End If
                    FREndX.X = nminOSP.X
                    ' Filters go to the first activeFilterUnitCount units by index; the rest
                    ' connect straight into their unit.
                    If activeFilterUnitCount > actCount Then
                        Dim filterLowerLeft As New SdoPoint(nminOSP.X - FLCenter.X, actYPoint)                        '電源箱座標.
                        drawingActiveFilterBox(layer, color, filterLowerLeft.X, filterLowerLeft.Y, filterLowerLeft.X + FL.X, filterLowerLeft.Y + FL.Y, floorKey)
                        line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, npCenter.X + lineXOffset, npCenter.Y, nminOSP.X, npCenter.Y, floorKey, Nothing)
                        drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, nminOSP.X, npCenter.Y, nminOSP.X, filterLowerLeft.Y + FL.Y, floorKey, Nothing)

                        If FRX.Y < -200 Then
                            FRX.Y = line1.Vertexes.Item(1).Y
                        End If
                        FREndX.Y = line1.Vertexes.Item(1).Y

                        drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, nminOSP.X, filterLowerLeft.Y, nminOSP.X, nminOSP.Y, floorKey, outdoors.First.Shape)
                        actCount += 1                                                   '電源箱描画枝数を増やす.
                    Else
                        line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, npCenter.X + lineXOffset, npCenter.Y, nminOSP.X, npCenter.Y, floorKey, Nothing)

                        drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, nminOSP.X, npCenter.Y, nminOSP.X, nminOSP.Y, floorKey, outdoors.First.Shape)

                        If FRX.Y < -200 Then
                            FRX.Y = line1.Vertexes.Item(1).Y
                        End If
                        FREndX.Y = line1.Vertexes.Item(1).Y
                    End If
                    ' Each box has its own feed line leftwards to the same end X as the
                    ' shared-feed path, with phase-dependent ticks.
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, npCenter.X - lineXOffset, npCenter.Y, OUPoint.X - 100 - MoveMFSOffsetX, npCenter.Y, floorKey, Nothing)

                    Dim decolationpoint As New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 10, npCenter.Y)
                    Dim rad As Double = PI / 4
                    Dim decoLen As Integer = 4
                    Dim decoX As Double = Sin(rad) * decoLen
                    Dim decoY As Double = Cos(rad) * decoLen
                    Dim decoLoopNum As Integer = 4
                    '相に応じて、短い横の点を減らす。
                    Dim ou_Master As FixedOutdoorUnit = Nothing
                    If Not ts.SetOutdoorUnit Is Nothing Then
                        ou_Master = ts.SetOutdoorUnit
                    Else
                        ou_Master = outdoors.First.Master
                    End If
                    If (ou_Master.Phase = 1) Then
                        decoLoopNum = 2
                    End If
                    If (ou_Master.NonuseNewtralPoint) Then
                        decoLoopNum -= 1
                    End If
                    For j = 0 To decoLoopNum
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next
                Else
                    '山線単純表記.
                    Dim mint As Integer = CType(15 * Ceiling(i / 2), Integer)
                    If OUC = 4 Then
                        If i < 2 Then
                            mint *= -1
                        End If
                    ElseIf i Mod 2 <> 0 Then
                        mint *= -1
                    End If
                    Dim minOSP As New SdoPoint(x(i), OUPoint.Y)
                    If ts.IsLC OrElse ts.IsRAC Then
                        minOSP.Y += 10
                        minOSP.X -= 10
                    End If
                    Dim npCenter As SdoPoint = minOSP

                    ' The box sits 70 plus mint from the branch point and 40 to its left, or 30
                    ' for four and five units; five units are also pulled back 15.
                    npCenter.Y += 70 + mint
                    If OUC = 5 Then
                        npCenter.Y -= 15
                        npCenter.X -= 30
                    ElseIf OUC = 4 Then
                        npCenter.X -= 30
                    Else
                        npCenter.X -= 40
                    End If

                    Dim line1 As SdoPolylineShape = Nothing
                    '電源供給の開始位置.

                    Dim BoxXOffset As Double = 20
                    ' Same box, branch and feed sequence as the filtered path, but without filter
                    ' boxes; FRX and actYPoint are not touched here.
                    drawingPowerSupplyBox(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, npCenter.ToPoint, floorKey, False)                        'BOX描画
                    If minBOXX > CType(npCenter.X - BoxXOffset, Integer) Then
                        minBOXX = CType(npCenter.X - BoxXOffset, Integer)
                    End If
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, npCenter.X + BoxXOffset, npCenter.Y, minOSP.X, npCenter.Y, floorKey, Nothing)
                    drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, minOSP.X, npCenter.Y, minOSP.X, minOSP.Y, floorKey, outdoors.First.Shape)
                    line1 = drawPowerSupplyLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, npCenter.X - BoxXOffset, npCenter.Y, OUPoint.X - 100 - MoveMFSOffsetX, npCenter.Y, floorKey, Nothing)

                    Dim decolationpoint As New SdoPoint((line1.Vertexes.Item(0).X + line1.Vertexes.Item(1).X) / 2 + 10, npCenter.Y)
                    Dim rad As Double = PI / 4
                    Dim decoLen As Integer = 4
                    Dim decoX As Double = Sin(rad) * decoLen
                    Dim decoY As Double = Cos(rad) * decoLen
                    Dim decoLoopNum As Integer = 4
                    '相に応じて、短い横の点を減らす。
                    Dim ou_Master As FixedOutdoorUnit = Nothing
                    If Not ts.SetOutdoorUnit Is Nothing Then
                        ou_Master = ts.SetOutdoorUnit
                    Else
                        ou_Master = outdoors.First.Master
                    End If
                    If (ou_Master.Phase = 1) Then
                        decoLoopNum = 2
                    End If
                    If (ou_Master.NonuseNewtralPoint) Then
                        decoLoopNum -= 1
                    End If
                    For j = 0 To decoLoopNum
                        drawPowerSupplyDecolationLine(layer, TubingSystem.PowerBaseData.ColorType.特殊, color, decolationpoint.X + decoX, decolationpoint.Y + decoY, decolationpoint.X - decoX, decolationpoint.Y - decoY, floorKey)
                        decolationpoint.X -= 4
                    Next
                End If
            Next
        End If

        ' The filter label goes FL.X/2 + 4 left of the first branch X on the filter row, nudged by
        ' a per-count offset from pattern. Counts above five reuse the last entry.
        If activeFilterUnitCount > 0 Then
            Dim activeFieldText As New SdoPoint(FRX.X - FL.X / 2 - 4, actYPoint)
            Dim pattern() As Integer = {0, 1, 0, 4, 3, 3}
            If OUC <= 5 Then
                activeFieldText.Y += pattern(OUC)
            Else
                activeFieldText.Y += pattern(5)
            End If
            ' Localized label text, fetched by resource key.
            Dim text As String = ResourceUtility.GetInstance.GetString("D0001F1273")
            drawPowerSupplyText(TubingSystem.PowerBaseData.ColorType.アクティブフィルタ, CInt(activeFieldText.X), CInt(activeFieldText.Y), text, layer, color, floorKey, SdoShapePinTypes.LeftMiddle, False, 0)
        End If

        ' Default supply text row: 70 from the pin Y plus 15 for each full group of three units.
        ' Example: five units give Floor(5/3) = 1, so pin Y + 85.
        Dim buhinAddY As Integer = CType(Math.Floor(OUC / 3.0), Int32)
        Dim supplyOutputPoint As New SdoPoint(OUPoint.X - 40, OUPoint.Y + 70 + ((buhinAddY * 10) * 1.5))

        If ts.IsLC OrElse ts.IsRAC Then
            supplyOutputPoint.Y += 10
        End If
        If (OUC = 4) Then
            supplyOutputPoint.Y += 15
        End If


        ' Layout-specific rows replace the default. The per-unit filter path uses its last box
        ' row, the same formula as npCenter.Y for i = OUC − 1; the shared feed uses its box row.
        ' Either way the LC/RAC and four-unit nudges above are discarded.
        If hasVerticalBranch = False AndAlso activeFilterUnitCount >= 1 Then
            supplyOutputPoint.Y = minBOXP.Y + 55 + 15 * (OUC - 1)
            If OUC >= 3 Then
                supplyOutputPoint.Y -= (OUC - 2) * 7
            End If
        ElseIf hasVerticalBranch = True Then
            supplyOutputPoint.Y = minVLX
        End If
        ' Text starts 20 past the chosen row.
        supplyOutputPoint.Y += 20
        ' Built before X is moved, so it receives supplyOutputPoint with the default X and the row
        ' set above.
        Dim suppliesText As String = getOutdoorSupplyText(ts.GetSystemOuMaster, supplyOutputPoint)
        ' Text X is 10 left of the leftmost box edge.
        supplyOutputPoint.X = minBOXX - 10

        ' Appends three bullet notes below the supply text and frames them with bracket lines.
        If hasActiveFilter Then
            Dim l1 As String = ResourceUtility.GetInstance.GetString("D0001F1316")
            Dim l2 As String = ResourceUtility.GetInstance.GetString("D0001F1317")
            Dim l3 As String = ResourceUtility.GetInstance.GetString("D0001F1318")
            suppliesText &= (Environment.NewLine & Environment.NewLine & "・" & l1 & Environment.NewLine & "・" & l2 & Environment.NewLine & l3)
            supplyOutputPoint.Y += 55
            '! SP-4049 対応
            Dim Offset As Double = supplyOutputPoint.Y - 20
            If hasVerticalBranch Then
                Offset += 25
            End If
            ' Left bracket: a vertical at X − 5 from Offset to Offset − 50, with 10-wide ends
            ' pointing toward the text.
            Dim fr As Integer() = {CType(supplyOutputPoint.X + 5, Integer), CType(Offset, Integer), CType(supplyOutputPoint.X - 5, Integer), CType(Offset, Integer)}
            drawActiveFilterDecolationLine(layer, color, floorKey, fr)
            Dim fr2 As Integer() = {CType(supplyOutputPoint.X - 5, Integer), CType(Offset, Integer), CType(supplyOutputPoint.X - 5, Integer), CType(Offset - 50, Integer)}
            drawActiveFilterDecolationLine(layer, color, floorKey, fr2)
            Dim fr3 As Integer() = {CType(supplyOutputPoint.X - 5, Integer), CType(Offset - 50, Integer), CType(supplyOutputPoint.X + 5, Integer), CType(Offset - 50, Integer)}
            drawActiveFilterDecolationLine(layer, color, floorKey, fr3)

            ' The right bracket mirrors it at X + 180 with its ends pointing back, so the notes
            ' sit inside a frame 185 wide.
            Dim fr4 As Integer() = {CType(supplyOutputPoint.X + 170, Integer), CType(Offset, Integer), CType(supplyOutputPoint.X + 180, Integer), CType(Offset, Integer)}
            drawActiveFilterDecolationLine(layer, color, floorKey, fr4)
            Dim fr5 As Integer() = {CType(supplyOutputPoint.X + 180, Integer), CType(Offset, Integer), CType(supplyOutputPoint.X + 180, Integer), CType(Offset - 50, Integer)}
            drawActiveFilterDecolationLine(layer, color, floorKey, fr5)
            Dim fr6 As Integer() = {CType(supplyOutputPoint.X + 180, Integer), CType(Offset - 50, Integer), CType(supplyOutputPoint.X + 170, Integer), CType(Offset - 50, Integer)}

            drawActiveFilterDecolationLine(layer, color, floorKey, fr6)

            '! SP-4049 対応
            If hasVerticalBranch Then
                Dim l4 As String = ResourceUtility.GetInstance.GetString("D0001F1121")
                Dim l5 As String = ResourceUtility.GetInstance.GetString("D0001F1120")
                suppliesText &= Environment.NewLine
                suppliesText &= Environment.NewLine
                suppliesText &= l4 & "(" & l5 & ")"
                supplyOutputPoint.Y += 25
            End If
        End If
        ' Final supply text, passed a Nothing pin type, unlike the centered and left-middle texts
        ' drawn above.
        drawPowerSupplyText(TubingSystem.PowerBaseData.ColorType.特殊, CInt(supplyOutputPoint.X), CInt(supplyOutputPoint.Y), suppliesText, layer, color, floorKey, Nothing, False, 0)


    End Sub
End Class
