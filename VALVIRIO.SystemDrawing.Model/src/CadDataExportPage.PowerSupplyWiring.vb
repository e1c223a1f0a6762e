' Draws the power-supply symbols on an SdoPage: S-shaped wavy lines made from paired arcs, a
' breaker rectangle with a "B" label, pull boxes with crossed diagonals, and wire polylines with
' slanted count marks. Each shape goes through the same steps: it is created through page.Shapes,
' passed to InitializeShape with a layer key, given its placement properties, then refreshed.
' AddPowerSupplyWiring passes its polyline to the shape-based AddMarkForPowerSupplyWiring. That
' overload picks the mark position and orientation and hands them to the page-based overload,
' which draws the marks. AddPulBox also sets the class field _pullBoxExistFlag.
Imports Belnedex.DrawingObjects
Partial Public Class CadDataExportPage

    ''' <summary>
    ''' ＳA種類の波線を作画する
    ''' </summary>
    Private Function AddWavyLine(page As SdoPage, centerPt As SdoPoint, layerKey As String) As SdoShapeList
        Dim result = New SdoShapeList()
        ' The two arcs span 20 units in Y, centred on centerPt. The first runs from centerPt.Y +
        ' 10 back to centerPt, and the second from centerPt.Y - 10 to centerPt.
        Dim firstPt = New SdoPoint(centerPt.X, centerPt.Y + 10)
        Dim secondPt = centerPt

        Dim moveX As Decimal = 5 '半円の膨らみ
        Dim midPt = New SdoPoint(centerPt.X + moveX, (firstPt.Y + centerPt.Y) / 2)
        ' midPt is 5 units from centerPt in both X and Y, so it lies the same distance (sqrt 50,
        ' about 7.07) from centerPt and from firstPt. Using that distance as the radius puts both
        ' arc endpoints on the circle.
        Dim radius As Decimal = SdoTools.GetPointDistance(centerPt, midPt)

        ' With moveX = 5 this arc bulges toward +X. The second arc uses -5, so it bulges the other
        ' way and the pair forms an S through centerPt.
        Dim arc1 = page.Shapes.AddArc(midPt, radius, firstPt, secondPt, -1)
        InitializeShape(arc1, layerKey)
        arc1.Refresh()
        result.Add(arc1)

        Dim firstPt2 = New SdoPoint(centerPt.X, centerPt.Y - 10)
        Dim secondPt2 = centerPt

        Dim moveX2 As Decimal = -5 '半円の膨らみ
        Dim midPt2 = New SdoPoint(centerPt.X + moveX2, (firstPt2.Y + centerPt.Y) / 2)
        Dim radius2 As Decimal = SdoTools.GetPointDistance(centerPt, midPt2)

        Dim arc2 = page.Shapes.AddArc(midPt2, radius2, firstPt2, secondPt2, -1)
        InitializeShape(arc2, layerKey)
        arc2.Refresh()
        result.Add(arc2)

        Return result
    End Function

    ''' <summary>
    ''' Draws two horizontal S lines, one at centerPt and one 5 units away in Y (minus by default,
    ''' plus when isFromDown). All four arcs are then grouped into one group shape on the page.
    ''' </summary>
    Private Function AddWavyLineHorizon(page As SdoPage, centerPt As SdoPoint, layerKey As String, Optional isFromDown As Boolean = False) As SdoGroupShape
        Dim result = New SdoShapeList()

        Dim firstPt = New SdoPoint(centerPt.X, centerPt.Y - 5)
        If isFromDown Then
            firstPt.Y = centerPt.Y + 5
        End If

        '上の部分
        result.AddRange(AddWavyLineHorizonSub(page, centerPt, layerKey))
        '下の部分
        result.AddRange(AddWavyLineHorizonSub(page, firstPt, layerKey))

        ' The caller gets back the group built from the four arcs, not the arc list.
        Return page.Shapes.AddGroup(result, -1)
    End Function

    ''' <summary>
    ''' ＳA種類の波線(H)を作画する
    ''' </summary>
    Private Function AddWavyLineHorizonSub(page As SdoPage, basePt As SdoPoint, layerKey As String, Optional width As Double = 20) As SdoShapeList
        Dim result = New SdoShapeList()

        '下の部分
        Dim firstPt2 = New SdoPoint(basePt.X - width / 2, basePt.Y)

        ' With the default width 20, firstPt2 is (X-10, Y), midPt2 is (X-5, Y-5) and the radius is
        ' about 7.07. That is also midPt2's distance to firstPt2, so the arc runs from basePt to
        ' firstPt2 on that circle. The second arc mirrors this on the +X side, centred at (X+5,
        ' Y+5).
        Dim midPt2 = New SdoPoint((basePt.X + firstPt2.X) / 2, basePt.Y - width / 4)
        Dim radius2 As Decimal = SdoTools.GetPointDistance(basePt, midPt2)

        Dim arc1 = page.Shapes.AddArc(midPt2, Convert.ToDouble(radius2), basePt, firstPt2, -1)
        InitializeShape(arc1, layerKey)
        arc1.Refresh()
        result.Add(arc1)

        '上の部分
        Dim firstPt = New SdoPoint(basePt.X + width / 2, basePt.Y)

        Dim midPt = New SdoPoint((basePt.X + firstPt.X) / 2, basePt.Y + width / 4)
        Dim radius As Decimal = SdoTools.GetPointDistance(midPt, basePt)

        Dim arc2 = page.Shapes.AddArc(midPt, Convert.ToDouble(radius), basePt, firstPt, -1)
        InitializeShape(arc2, layerKey)
        arc2.Refresh()
        result.Add(arc2)

        ' The list holds the -X arc and then the +X arc. Together they span width units in X,
        ' centred on basePt.
        Return result
    End Function

    ''' <summary>
    ''' 「B」ブレーカの作画
    ''' </summary>
    Private Function AddBrakerShape(page As SdoPage, pt As SdoPoint, Optional writeB As Boolean = True) As SdoShape
        ' The 30 by 10 rectangle is created at the origin and only afterwards placed through Pin
        ' and PinType.
        Dim brakerShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(30, 10), -1)
        InitializeShape(brakerShape, PowerSourceLayerName)
        brakerShape.Pin = pt
        brakerShape.PinType = SdoShapePinTypes.CenterMiddle

        brakerShape.Refresh()

        If writeB Then
            ' The label is placed at the rectangle's pin after Refresh, so it shares the breaker's
            ' centre. It stays on the page but is not returned; callers only get the rectangle
            ' back.
            Dim text = page.Shapes.AddText(brakerShape.Pin.X, brakerShape.Pin.Y, "B", -1)
            InitializeShape(text, PowerSourceLayerName)
            text.PinType = SdoShapePinTypes.CenterMiddle
            text.TextFontName = _textFontName
            text.TextFontHeight = 10
            text.Refresh()
        End If
        Return brakerShape
    End Function

    ''' <summary>
    ''' 配電線なり、制御線なりの作画
    ''' </summary>
    Private Function AddPowerSupplyWiring(page As SdoPage, pointList As List(Of SdoPoint), type As WireTypeKeys, startShape As SdoShape, endShape As SdoShape) As SdoShapeList

        ' Each non-null shape is wrapped in a one-element list. A missing shape is passed to
        ' ProcessPointList as Nothing, not as an empty list.
        Dim startShapeParam As List(Of SdoShape) = Nothing
        Dim endShapeParam As List(Of SdoShape) = Nothing

        If startShape IsNot Nothing Then
            startShapeParam = New List(Of SdoShape)
            startShapeParam.Add(startShape)
        End If

        If endShape IsNot Nothing Then
            endShapeParam = New List(Of SdoShape)
            endShapeParam.Add(endShape)
        End If

        ' The same pointList object goes to ProcessPointList and is then drawn, so any change that
        ' call makes to the list shows up in the polyline.
        ProcessPointList(startShapeParam, endShapeParam, pointList)

        Return AddPowerSupplyWiring(page, pointList, type)
    End Function

    ''' <summary>
    ''' 配電線なり、制御線なりの作画
    ''' </summary>
    Private Function AddPowerSupplyWiring(page As SdoPage, pointList As List(Of SdoPoint), type As WireTypeKeys) As SdoShapeList

        Dim resultShape = New SdoShapeList()

        ' Vertices are added in list order, so the polyline follows pointList exactly. The
        ' polyline is always first in the returned list, followed by any marks.
        Dim lineTypeShape = page.Shapes.AddPolyline(-1)
        InitializeShape(lineTypeShape, PowerSourceLayerName)
        For Each targetPt In pointList
            lineTypeShape.Vertexes.Add(targetPt)
        Next
        lineTypeShape.Refresh()
        resultShape.Add(lineTypeShape)

        ' WireTypeKeys.none skips the marks entirely. Any other value gets marks placed on this
        ' polyline.
        If type <> WireTypeKeys.none Then
            Dim verticalMarkList = AddMarkForPowerSupplyWiring(lineTypeShape, type)
            resultShape.AddRange(verticalMarkList)
        End If

        Return resultShape

    End Function

    ''' <summary>
    ''' Overload that draws the marks on PowerSourceLayerName.
    ''' </summary>
    Private Function AddMarkForPowerSupplyWiring(lineTypeShape As SdoShape, type As WireTypeKeys) As SdoShapeList
        Return AddMarkForPowerSupplyWiring(lineTypeShape, type, PowerSourceLayerName)
    End Function

    Private Function AddMarkForPowerSupplyWiring(lineTypeShape As SdoShape, type As WireTypeKeys, layerKey As String) As SdoShapeList
        Dim pt As New SdoPoint(0, 0)

        '線分シェイプの場合、マーク作画位置は最も長い線分の中点
        '矩形シェイプの場合、図形の中心に作画する
        Dim houtei As Boolean = False
        ' For a line or polyline, the mark goes on the midpoint of its longest segment. For any
        ' other shape it goes on the centre of RectRegion, and houtei stays False, so the marks
        ' use the horizontal style.
        If (TypeOf lineTypeShape Is SdoLineShape) OrElse (TypeOf lineTypeShape Is SdoPolylineShape) Then
            Dim pList = lineTypeShape.Vertexes.GetMaxDistanceLine(False)
            Dim markP = pList.GetMiddlePoint()
            Dim angle = SdoMath.RepairDegrees(SdoMath.Degrees(pList.GetAngle))

            pt.X = markP.X
            pt.Y = markP.Y

            ' houtei becomes True when the longest segment's angle lies strictly between 45 and
            ' 135 or between 225 and 315 degrees. A segment at 90 gets vertical-style marks, while
            ' one at 30, or at exactly 45, gets horizontal-style marks.
            If (angle > 45 AndAlso angle < 135) OrElse (angle > 225 AndAlso angle < 315) Then
                houtei = True
            End If
        Else
            pt = lineTypeShape.RectRegion.Center
        End If

        ' The page comes from the shape's owning collection, so the marks are added to the same
        ' page as the wire.
        Return AddMarkForPowerSupplyWiring(lineTypeShape.OwnerCollection.Page, pt, type, layerKey, houtei)
    End Function

    ''' <summary>
    ''' Every mark is the same slanted line from (0,0) to (5*scale, 10*scale), placed through Pin
    ''' and turned by Angle. Two marks are always drawn, plus one more for each threshold that type
    ''' exceeds, so 三本 gives three marks and 四本 gives four.
    ''' </summary>
    Private Function AddMarkForPowerSupplyWiring(page As SdoPage, centerLocation As SdoPoint, type As WireTypeKeys, layerKey As String, verticalFlag As Boolean, Optional scale As Double = 1) As SdoShapeList
        Dim resultShape = New SdoShapeList()
        Dim shapeSize = New SdoSize(5 * scale, 10 * scale)

        If verticalFlag = True Then
            '垂直の場合
            Dim markLine = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
            InitializeShape(markLine, layerKey)
            markLine.Pin = centerLocation
            markLine.Angle = 90
            markLine.Refresh()
            resultShape.Add(markLine)

            Dim markLine2 = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
            InitializeShape(markLine2, layerKey)
            markLine2.Pin = New SdoPoint(centerLocation.X, centerLocation.Y - shapeSize.Width)
            markLine2.Angle = 90
            markLine2.Refresh()
            resultShape.Add(markLine2)

            ' These checks compare enum values, so they rely on WireTypeKeys rising from 二本 to
            ' 四本 in declared order. Reordering the enum changes how many marks are drawn.
            If type > WireTypeKeys.二本 Then
                Dim markLine3 = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
                InitializeShape(markLine3, layerKey)
                markLine3.Pin = New SdoPoint(centerLocation.X, centerLocation.Y + shapeSize.Width)
                markLine3.Angle = 90
                markLine3.Refresh()
                resultShape.Add(markLine3)
            End If

            If type > WireTypeKeys.三本 Then
                Dim markLine4 = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
                InitializeShape(markLine4, layerKey)
                markLine4.Pin = New SdoPoint(centerLocation.X, centerLocation.Y + shapeSize.Width * 2)
                markLine4.Angle = 90
                markLine4.Refresh()
                resultShape.Add(markLine4)
            End If

            If type > WireTypeKeys.四本 Then
                Dim markLine5 = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
                InitializeShape(markLine5, layerKey)
                markLine5.Pin = New SdoPoint(centerLocation.X, centerLocation.Y - shapeSize.Width * 2)
                markLine5.Angle = 90
                markLine5.Refresh()
                resultShape.Add(markLine5)
            End If
        Else
            '水平の場合
            Dim markLine = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
            InitializeShape(markLine, layerKey)
            markLine.Pin = New SdoPoint(centerLocation.X - shapeSize.Width / 2, centerLocation.Y)
            markLine.Angle = -10
            markLine.Refresh()
            resultShape.Add(markLine)

            Dim markLine2 = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
            InitializeShape(markLine2, layerKey)
            markLine2.Pin = New SdoPoint(centerLocation.X + shapeSize.Width / 2, centerLocation.Y)
            markLine2.Angle = -10
            markLine2.Refresh()
            resultShape.Add(markLine2)

            If type > WireTypeKeys.二本 Then
                Dim markLine3 = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
                InitializeShape(markLine3, layerKey)
                markLine3.Pin = New SdoPoint(centerLocation.X, centerLocation.Y)
                markLine3.Angle = -10
                markLine3.Refresh()
                resultShape.Add(markLine3)
            End If

            If type > WireTypeKeys.三本 Then
                Dim markLine4 = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
                InitializeShape(markLine4, layerKey)
                markLine4.Pin = New SdoPoint(centerLocation.X + shapeSize.Width, centerLocation.Y)
                markLine4.Angle = -10
                markLine4.Refresh()
                resultShape.Add(markLine4)
            End If

            If type > WireTypeKeys.四本 Then
                Dim markLine5 = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(shapeSize.Width, shapeSize.Height), -1)
                InitializeShape(markLine5, layerKey)
                markLine5.Pin = New SdoPoint(centerLocation.X - shapeSize.Width, centerLocation.Y)
                markLine5.Angle = -10
                markLine5.Refresh()
                resultShape.Add(markLine5)
            End If
        End If

        Return resultShape
    End Function

    ''' <summary>
    ''' プルボックスの作画
    ''' </summary>
    Private Function AddPulBox(page As SdoPage, pt As SdoPoint, layerKey As String) As SdoShape
        Dim pullBoxSize As SdoSize
        pullBoxSize = New SdoSize(15, 15) 'プルボックス（プルボックスのサイズは15*15固定）

        Dim pullBoxShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(pullBoxSize.Width, pullBoxSize.Height), -1)
        InitializeShape(pullBoxShape, layerKey)
        pullBoxShape.Pin = pt
        pullBoxShape.PinType = SdoShapePinTypes.CenterMiddle

        pullBoxShape.Refresh()

        ' The two diagonals run corner to corner of a 15 by 15 box and are pinned at pt to form a
        ' cross inside the rectangle. Only the rectangle is returned; the diagonals stay on the
        ' page.
        Dim lineTypeShape1 = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(pullBoxSize.Width, pullBoxSize.Height), -1)
        InitializeShape(lineTypeShape1, layerKey)
        lineTypeShape1.Pin = pt
        lineTypeShape1.Refresh()
        Dim lineTypeShape2 = page.Shapes.AddLine(New SdoPoint(0, pullBoxSize.Height), New SdoPoint(pullBoxSize.Width, 0), -1)
        InitializeShape(lineTypeShape2, layerKey)
        lineTypeShape2.Pin = pt
        lineTypeShape2.Refresh()

        ' Records on the instance that at least one pull box has been drawn. Nothing in this
        ' method clears the flag.
        _pullBoxExistFlag = True
        Return pullBoxShape
    End Function

End Class
