' Draws the pieces of a power supply diagram on the shared drawing page of _ts: wire segments,
' breaker boxes, caption texts and short decoration strokes. Each draw helper adds its shape to
' the given layer, locks it according to the colour type, refreshes it and, unless DrawReport is
' set, registers a data object in the matching list on _ts. drawLeakDetectorIFSupply combines
' these helpers into a complete supply symbol beside a shape. The rotation and unit-vector helpers
' at the end compute point lists for wire segments and the outline of a rotated isolator box.
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.TubingSystem
Imports Belnedex.DrawingObjects.SdoMath
Partial Public Class AutoPowerSupply
    Inherits AutoWiring

    ''' <summary>
    ''' Builds the outdoor unit caption. When isShowMcaMocp is on and either MCA or MOCAP is
    ''' non-zero (for example MCA 0 and MOCAP 15), a second line is added showing both values with
    ''' ampereUnit.
    ''' </summary>
    Private Function getOutdoorSupplyText(ouMaster As FixedOutdoorUnit, Optional ByRef textPos As SdoPoint = Nothing) As String

        Dim text As String = ""
        text = ouMaster.ErectricalCaptionOU
        If isShowMcaMocp Then
            Dim mca As Decimal = ouMaster.MCA
            Dim mocap As Decimal = ouMaster.MOCAP
            If mca <> 0 OrElse mocap <> 0 Then
                text += System.Environment.NewLine
                text += String.Format(mcaMocpTextFormat, mca.ToString() + ampereUnit, mocap.ToString() + ampereUnit)
                ' textPos is ByRef, so the caller's Y grows by 10 to make room for the added line;
                ' it is left unchanged when no second line is added.
                textPos.Y += 10
            End If
        End If
        Return text
    End Function

#Region "mist"
    ''' <summary>
    ''' Places a breaker box to the left of ldifShape. Line A and line B run from the box's right
    ''' edge to the shape, line C is a 30-unit stub off the box's left edge carrying three slanted
    ''' marks, and the supply text is placed beside the box.
    ''' </summary>
    Public Sub drawLeakDetectorIFSupply(floorkey As Integer, layer As GlobalModule.ReservedLayerKeys, ldifShape As SdoShape, Optional isUpperSide As Boolean = True)
        Dim colorType As PowerBaseData.ColorType = PowerBaseData.ColorType.通常室内機
        Dim lineColor = Me.defaultLineColor

        Dim shapePin As System.Drawing.Point = ldifShape.RectRegion.Center.ToPoint
        ' Snaps the shape's centre to a 10-unit grid, for example X 123 becomes Round(12.3) * 10 =
        ' 120.
        shapePin.X = ConvertValue.Round(shapePin.X / 10, 0) * 10
        shapePin.Y = ConvertValue.Round(shapePin.Y / 10, 0) * 10
        If isUpperSide Then
            ' On the upper side, an FsSvAccIcon tag keeps the snapped centre as the target; any
            ' other tag shifts it by (-10, +10). The lower side always shifts by (-10, -10).
            If Not TypeOf (ldifShape.Tag) Is FsSvAccIcon Then
                shapePin.X -= 10
                shapePin.Y += 10
            End If
        Else
            shapePin.X -= 10
            shapePin.Y -= 10
        End If
        Dim bpoint = shapePin
        If isUpperSide Then
            ' The box centre sits 70 to the left on the upper side and is offset in Y by
            ' MoveMFSOffsetX, the same constant drawingPowerSupplyBox uses as the box half-width.
            bpoint.X -= 70
            bpoint.Y += MoveMFSOffsetX
        Else
            bpoint.X -= 50
            bpoint.Y -= 40
        End If

        Dim boxb As SdoRectangleShape = drawingPowerSupplyBox(layer, colorType, lineColor, bpoint, floorkey)

        Dim cbkey As Integer = 0
        ' cbkey stays 0 when the box carries no tag; otherwise it links the caption to that
        ' breaker's unique key.
        If boxb.Tag IsNot Nothing Then
            cbkey = CType(boxb.Tag, CircuitBreakerData).UniqueKey
        End If

        '線A

        Dim line1p1 As New System.Drawing.Point(boxb.Pin.X + boxb.Width / 2, boxb.Pin.Y)
        ' Pin.X plus half the width is the box's right edge, because drawingPowerSupplyBox builds
        ' the rectangle symmetrically around its pin.
        Dim line1p2 As New System.Drawing.Point(line1p1)
        ' Upper side: line A is a 30-unit horizontal stub and line B then runs from the stub's end
        ' to the target. Lower side: line A runs horizontally all the way to the target's X, so
        ' line B only covers the remaining vertical gap.
        If isUpperSide Then
            line1p2.X += 30
        Else
            line1p2.X = shapePin.X
        End If
        drawPowerSupplyLine(layer, colorType, lineColor, line1p1.X, line1p1.Y, line1p2.X, line1p2.Y, floorkey)
        '線B
        Dim line2p1 As New System.Drawing.Point(line1p2)
        Dim line2p2 As New System.Drawing.Point(shapePin)
        ' Passing ldifShape orders line B behind that shape on the page.
        drawPowerSupplyLine(layer, colorType, lineColor, line2p1.X, line2p1.Y, line2p2.X, line2p2.Y, floorkey, ldifShape)
        '線C
        Dim line3p1 As New System.Drawing.Point(boxb.Pin.X - boxb.Width / 2, boxb.Pin.Y)
        Dim line3p2 As New System.Drawing.Point(line3p1)
        line3p2.X += -30
        drawPowerSupplyLine(layer, colorType, lineColor, line3p1.X, line3p1.Y, line3p2.X, line3p2.Y, floorkey)

        ' At 45 degrees with radius 4, both offsets are about 2.83, so each mark is a diagonal
        ' about 8 units long. After CInt it spans from (x+3, y+3) to (x-3, y-3).
        Dim th As Double = Math.PI / 4
        Dim lineRadius As Integer = 4
        Dim offsetX As Double = Math.Sin(th) * lineRadius
        Dim offsetY As Double = Math.Cos(th) * lineRadius
        '■描画開始座標
        Dim linelng As Integer = 2
        Dim line_pt As New System.Drawing.Point(line3p2)
        ' Starts at the midpoint of line C, then moves right by linelng * lineRadius / 2 = 4. With
        ' line3p1.X = 100 and line3p2.X = 70, the midpoint is 85 and the three marks fall at 89,
        ' 85 and 81, centred on the stub.
        line_pt.X = line_pt.X + CInt((line3p1.X - line3p2.X) / 2)
        line_pt.X = line_pt.X + CInt((linelng * lineRadius / 2))
        ' The loop runs from 0 to linelng inclusive, which draws three marks spaced lineRadius
        ' apart.
        For i = 0 To linelng
            drawPowerSupplyDecolationLine(layer, colorType, lineColor, CInt(line_pt.X + offsetX), CInt(line_pt.Y + offsetY), CInt(line_pt.X - offsetX), CInt(line_pt.Y - offsetY), floorkey)
            line_pt.X = line_pt.X - lineRadius
        Next


        '電源テキスト
        Dim txtvalue As String = GetIndoorUnitSupplyText(_ts, Nothing, True)

        ' No caption is drawn for an empty text. Otherwise it sits 13 units above or below the box
        ' centre depending on the side, is anchored at its right-bottom corner and carries cbkey.
        If Not String.IsNullOrEmpty(txtvalue) Then
            Dim txtp As New System.Drawing.Point(boxb.Pin.ToPoint)
            If isUpperSide Then
                txtp.Y += 13
            Else
                txtp.Y -= 13
            End If
            drawPowerSupplyText(colorType, txtp.X, txtp.Y, txtvalue, layer, lineColor, floorkey, SdoShapePinTypes.RightBottom, False, cbkey)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Creates a PowerWire and a polyline on the active floor's version of mainLayer, links them
    ''' both ways through Tag and Shape, and initialises the polyline in power wiring input mode.
    ''' Both are returned through the ByRef parameters.
    ''' </summary>
    Private Sub InitializePowerWire(ByRef wr As PowerWire, ByRef shape As SdoShape)

        wr = _ts.PowerWires.Add
        shape = _ts.SdoPage.Shapes.AddPolyline(_ts.ConvertToActiveFloorLayerKey(mainLayer))
        shape.Tag = wr
        wr.Shape = CType(shape, SdoPolylineShape)
        _ts.InitializeSpgSdoPolylineShape(shape, GlobalModule.InputModeTypes.電源配線, 0)

    End Sub


    ''' <summary>
    ''' 電源配線を描画する
    ''' </summary>
    Private Sub drawingPowerWiring(layer As GlobalModule.ReservedLayerKeys, lines As List(Of List(Of Point)), lineColor As Color, Optional floorKey As Integer = 0, Optional manualWires As List(Of ControlWire) = Nothing, Optional instdiagTag As GlobalModule.InstDiagramViewOption = GlobalModule.InstDiagramViewOption.none,
                                     Optional rcTag As RmcTagItem = Nothing, Optional oderBack As Boolean = False) 'Rc系統線図関連処理


        Dim sdops As SdoPolylineShape = Nothing
        Dim str_pt As Point
        Dim end_pt As Point
        ' Manual wire styling applies only when manualWires is non-empty and has exactly one entry
        ' per point list. The i-th list then copies its tip styles from the i-th manual wire's
        ' shape.
        Dim istagon As Boolean = manualWires IsNot Nothing AndAlso manualWires.Any AndAlso lines.Count = manualWires.Count
        Dim index As Integer = 0
        ' Each point list becomes a chain of separate two-vertex polylines, one per consecutive
        ' pair. Three points give two segments, and a single point gives none because the inner
        ' loop runs from 1 to 0.
        For Each pointList In lines
            str_pt = pointList(0)
            Dim mansdops As SdoPolylineShape = Nothing
            If istagon Then
                mansdops = manualWires(index).Shape
                index += 1
            End If

            For i As Integer = 1 To pointList.LongCount - 1
                end_pt = pointList(i)
                Dim pw As PowerWire = Nothing

                sdops = _ts.SdoPage.Shapes.AddPolyline(layer)
                sdops.Vertexes.Add(str_pt.X, str_pt.Y)
                sdops.Vertexes.Add(end_pt.X, end_pt.Y)
                sdops.LineColor = lineColor

                If istagon AndAlso mansdops IsNot Nothing Then
                    sdops.LineColor = lineColor
                    sdops.LineStartTipPointStyleInfo.Import(mansdops.LineStartTipPointStyleInfo)
                    ' The imported start and end tip styles are forced to a fixed 0.03 scale,
                    ' whatever scale the manual wire used.
                    sdops.LineStartTipPointStyleInfo.ScaleHeight = 0.03
                    sdops.LineStartTipPointStyleInfo.ScaleWidth = 0.03
                    sdops.LineEndTipPointStyleInfo.Import(mansdops.LineEndTipPointStyleInfo)
                    sdops.LineEndTipPointStyleInfo.ScaleHeight = 0.03
                    sdops.LineEndTipPointStyleInfo.ScaleWidth = 0.03

                End If

                sdops.LineWidth = lineWidth
                sdops.LinePrintWidth.Items.Clear()
                sdops.LineStyle = Drawing2D.DashStyle.Solid
                ' Tag priority is rcTag first, then a non-zero instdiagTag. Only when neither is
                ' given, and DrawReport is off, is a new PowerWire created and cross-linked with
                ' the segment.
                If rcTag IsNot Nothing Then
                    sdops.Tag = rcTag
                ElseIf instdiagTag <> 0 Then
                    sdops.Tag = instdiagTag
                Else
                    If Not DrawReport Then
                        pw = _ts.PowerWires.Add
                        sdops.Tag = pw
                        pw.Shape = sdops
                    End If
                End If

                If oderBack Then
                    sdops.ZOrder(0)
                End If

                sdops.Refresh()
                ' The wire reads its shape parameters after Refresh and records the floor.
                ' Segments tagged with rcTag or instdiagTag get no PowerWire.
                If pw IsNot Nothing Then
                    pw.TakeInShapeParam()
                    pw.FloorKey = floorKey
                End If
                ' The end point becomes the next segment's start, so consecutive segments share
                ' vertices.
                str_pt = end_pt

            Next


        Next

    End Sub


    ''' <summary>
    ''' PowerSupply関連の線を描画する
    ''' </summary>
    ''' <param name="layer">レイヤー</param><param name="colorType">描画する要素の種類</param><param name="lineColor">色</param><param name="x1">始点X座標</param><param name="y1">始点Y座標</param><param name="x2">終点X座標</param>
    ''' <param name="y2">終点Y座標</param><param name="floorKey">階Key</param><param name="setOrderBackShape">背面に配置する基準のShape</param>
    ''' <returns>描画した線</returns>
    Private Function drawPowerSupplyLine(layer As GlobalModule.ReservedLayerKeys, colorType As PowerBaseData.ColorType, lineColor As Color, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, floorKey As Integer, Optional setOrderBackShape As SdoShape = Nothing) As SdoPolylineShape
        ' Draws one solid two-vertex segment. It is fully locked when CheckNotMoveColorType
        ' accepts colorType, and ordered behind setOrderBackShape when one is given.
        Dim dss As SdoPolylineShape = _ts.SdoPage.Shapes.AddPolyline(layer)


        dss.Vertexes.Add(x1, y1)
        dss.Vertexes.Add(x2, y2)
        dss.LineColor = lineColor
        dss.LineWidth = lineWidth
        dss.LinePrintWidth.Items.Clear()
        dss.LineStyle = Drawing2D.DashStyle.Solid
        If PowerBaseData.CheckNotMoveColorType(colorType) Then
            dss.MoveLocked = True
            dss.SizeLocked = True
            dss.AspectLocked = True
        End If
        If setOrderBackShape IsNot Nothing Then
            _ts.SdoPage.Shapes.SetOrderBack(dss, setOrderBackShape)
        End If
        dss.Refresh()

        ' The registered PowerWire records the colour type, the floor and whether the segment was
        ' ordered back, so that this state is kept with the wire data.
        If Not DrawReport Then
            Dim wireLine As PowerWire = _ts.PowerWires.Add
            wireLine.Shape = dss
            dss.Tag = wireLine
            wireLine.TakeInShapeParam()
            wireLine.DrawColorType = colorType
            wireLine.FloorKey = floorKey
            wireLine.SetOrderBack = (setOrderBackShape IsNot Nothing)
        End If

        Return dss
    End Function

    Private Function drawingPowerSupplyBox(layer As GlobalModule.ReservedLayerKeys, colorType As PowerBaseData.ColorType, lineColor As Color, pin As Point, floorKey As Integer, Optional isBranchKit As Boolean = False) As SdoRectangleShape
        Dim dx As Integer = AutoPowerSupply.MoveMFSOffsetX
        ' The rectangle is centred on pin, with half-width MoveMFSOffsetX and half-height 5. That
        ' gives a height of 10, or 20 for a branch kit.
        Dim dy As Integer = 5
        If isBranchKit Then
            dy = 10
        End If
        Dim dss As SdoRectangleShape = _ts.SdoPage.Shapes.AddRectangle(pin.X - dx, pin.Y + dy, pin.X + dx, pin.Y - dy, layer)

        dss.FillDraw = True
        dss.LineColor = lineColor
        dss.FillColor = Color.White
        dss.LineWidth = lineWidth
        dss.LinePrintWidth.Items.Clear()
        ' Size and aspect are locked for every box; moving is also locked only for colour types
        ' accepted by CheckNotMoveColorType.
        If PowerBaseData.CheckNotMoveColorType(colorType) Then
            dss.MoveLocked = True
            dss.SizeLocked = True
            dss.AspectLocked = True
        Else
            dss.SizeLocked = True
            dss.AspectLocked = True
        End If
        dss.Refresh()

        If Not DrawReport Then

            Dim cbdata As CircuitBreakerData = New CircuitBreakerData(dss, floorKey)
            cbdata.TakeInShapeParam()
            cbdata.DrawColorType = colorType
            ' Each registered breaker gets a new key from _ts, which other drawings (such as the
            ' caption in drawLeakDetectorIFSupply) can store to refer back to it.
            cbdata.UniqueKey = _ts.GetCircuitBreakerUniqueKey()
            _ts.CircuitBreakerDataList.Add(cbdata)

        End If

        Return dss
    End Function


    ''' <summary>
    ''' PowerSupply関連のテキストを描画する
    ''' </summary>
    ''' <param name="colorType">描画する要素の種類</param><param name="x">X座標</param><param name="y">Y座標</param><param name="text">テキスト</param>
    ''' <param name="layer">レイヤー番号</param><param name="textColor">テキストの色</param><param name="floorKey">階Key</param><param name="pinType">起点</param><param name="isRightArrign">右寄せならTrue</param><param name="cbKey">ブレーカーKey</param>
    ''' <returns>描画したPowerSupplyテキスト</returns>
    Protected Function drawPowerSupplyText(colorType As PowerBaseData.ColorType, x As Integer, y As Integer, text As String, layer As GlobalModule.ReservedLayerKeys,
                                           textColor As Color, floorKey As Integer,
                                           Optional pinType As SdoShapePinTypes = SdoShapePinTypes.CenterTop,
                                           Optional isRightArrign As Boolean = False, Optional cbKey As Integer = 0) As SdoTextShape
        ' Delegates placement and alignment to drawWiringText. This method only adds locking and
        ' the PowerSupplyTextData registration, which stores cbKey (0 when no breaker is linked).
        Dim text_str As SdoTextShape = drawWiringText(x, y, text, layer, textColor, pinType, isRightArrign)

        If PowerBaseData.CheckNotMoveColorType(colorType) Then
            text_str.MoveLocked = True
            text_str.SizeLocked = True
            text_str.AspectLocked = True
        End If
        text_str.Refresh()

        If Not DrawReport Then

            Dim tdata As PowerSupplyTextData = New PowerSupplyTextData(text_str, floorKey)
            tdata.TakeInShapeParam()
            tdata.DrawColorType = colorType

            tdata.CircuitBreakerKey = cbKey

            _ts.PowerSupplyTextDataList.Add(tdata)

        End If

        Return text_str
    End Function

    ''' <summary>
    ''' Same shape setup as drawPowerSupplyLine, but the result is registered as
    ''' PowerDecorationLineData instead of a PowerWire and is never ordered behind another shape.
    ''' </summary>
    Private Function drawPowerSupplyDecolationLine(layer As GlobalModule.ReservedLayerKeys, colorType As PowerBaseData.ColorType, lineColor As Color, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, floorKey As Integer) As SdoPolylineShape
        Dim ddls As SdoPolylineShape = _ts.SdoPage.Shapes.AddPolyline(layer)

        ddls.Vertexes.Add(x1, y1)
        ddls.Vertexes.Add(x2, y2)
        ddls.LineColor = lineColor
        ddls.LineWidth = lineWidth
        ddls.LinePrintWidth.Items.Clear()
        ddls.LineStyle = Drawing2D.DashStyle.Solid
        If PowerBaseData.CheckNotMoveColorType(colorType) Then
            ddls.MoveLocked = True
            ddls.SizeLocked = True
            ddls.AspectLocked = True
        End If

        ddls.Refresh()

        If Not DrawReport Then
            Dim power As PowerDecorationLineData = New PowerDecorationLineData(ddls, floorKey)
            power.TakeInShapeParam()
            power.DrawColorType = colorType
            _ts.PowerDecorationLineDataList.Add(power)
        End If

        Return ddls
    End Function

#Region "アクティブフィルタ"

    ''' <summary>
    ''' アクティブフィルタのブレーカーを描画する
    ''' </summary>
    ''' <param name="layer">レイヤー番号</param>
    ''' <param name="lineColor">線の色</param>
    ''' <param name="x1">描画座標X</param>
    ''' <param name="y1">描画座標Y</param>
    ''' <param name="x2">描画座標X</param>
    ''' <param name="y2">描画座標Y</param>
    ''' <param name="floorKey">階Key</param>
    Private Function drawingActiveFilterBox(layer As GlobalModule.ReservedLayerKeys, lineColor As Color, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, floorKey As Integer) As SdoRectangleShape
        ' Unlike drawingPowerSupplyBox, the corners are given explicitly, and the box is always
        ' fully locked and registered with the active filter colour type.
        Dim dss As SdoRectangleShape = _ts.SdoPage.Shapes.AddRectangle(x1, y1, x2, y2, layer)

        dss.FillDraw = True
        dss.LineColor = lineColor
        dss.FillColor = Color.White
        dss.LineWidth = lineWidth
        dss.LinePrintWidth.Items.Clear()

        dss.MoveLocked = True
        dss.SizeLocked = True
        dss.AspectLocked = True

        dss.Refresh()

        If Not DrawReport Then

            Dim cbData = New CircuitBreakerData(dss, floorKey)
            cbData.TakeInShapeParam()
            cbData.DrawColorType = PowerBaseData.ColorType.アクティブフィルタ
            cbData.UniqueKey = _ts.GetCircuitBreakerUniqueKey()
            _ts.CircuitBreakerDataList.Add(cbData)

        End If

        Return dss
    End Function

    ''' <summary>
    ''' アクティブフィルタのブレーカーの下に引く点線を描画
    ''' </summary>
    Private Function drawActiveFilterDecolationLine(layer As GlobalModule.ReservedLayerKeys, lineColor As Color, floorKey As Integer, ParamArray args() As Integer) As SdoPolylineShape
        ' args holds flattened X,Y pairs; fewer than four values (two points) draws nothing and
        ' returns Nothing.
        If args Is Nothing OrElse args.Length < 4 Then Return Nothing

        Dim pinList As New List(Of SdoPoint)
        ' Consecutive values are paired into points, so six arguments give idx 0 to 2 and a
        ' three-vertex polyline.
        For idx = 0 To args.Length / 2 - 1
            Dim gainIdx = idx * 2
            pinList.Add(New SdoPoint(args(gainIdx), args(gainIdx + 1)))
        Next
        Dim dns As SdoPolylineShape = _ts.SdoPage.Shapes.AddPolyline(layer)
        For Each pin In pinList
            dns.Vertexes.Add(pin.X, pin.Y)
        Next
        dns.LineColor = lineColor
        dns.LineWidth = lineWidth
        dns.LinePrintWidth.Items.Clear()
        dns.LineStyle = Drawing2D.DashStyle.Solid

        dns.MoveLocked = True
        dns.SizeLocked = True
        dns.AspectLocked = True

        dns.Refresh()

        If Not DrawReport Then

            Dim dataDeco As New PowerDecorationLineData(dns, floorKey)
            dataDeco.TakeInShapeParam()
            dataDeco.DrawColorType = PowerBaseData.ColorType.アクティブフィルタ
            _ts.PowerDecorationLineDataList.Add(dataDeco)

        End If

        Return dns
    End Function

#End Region

    ''' <summary>
    ''' Rotates only the first two points of vertex about centerPoint by angle; any further points
    ''' are ignored.
    ''' </summary>
    Private Function CalcRotationLineVertex(vertex As List(Of SdoPoint), centerPoint As SdoPoint, angle As Double) As List(Of SdoPoint)
        Dim beforePos1 As SdoPoint = CalcRotateVertex(vertex(0), centerPoint, angle)
        Dim beforePos2 As SdoPoint = CalcRotateVertex(vertex(1), centerPoint, angle)
        Return New List(Of SdoPoint) From {beforePos1, beforePos2}
    End Function

    ''' <summary>
    ''' 回転したIsolatorBoxのVertex4点取得
    ''' </summary>
    ''' <param name="vertex">Vertex2点</param>
    ''' <returns>Vertex4点</returns>
    Private Function CalcRotationIsolatorBoxVertex(vertex As List(Of SdoPoint)) As List(Of SdoPoint)

        ' Rotating vertex(1) by 90 about vertex(0) gives a direction perpendicular to the line,
        ' which is used to give the box its width of 6.
        Dim beforePos1 As SdoPoint = CalcRotateVertex(vertex(1), vertex(0), 90)

        Dim startUnitVec As SdoPoint = GetUnitVector(vertex(0), beforePos1)

        Dim boxWidthHalf As Double = 6 / 2
        Dim boxWidthHalfVec As New SdoPoint(startUnitVec.X * boxWidthHalf, startUnitVec.Y * boxWidthHalf)
        Dim lineUnitVec As SdoPoint = GetUnitVector(vertex(1), vertex(0))

        Dim vertexOffset = 5

        ' lineUnitVec points from vertex(1) back toward vertex(0), so the box's far end stops 5
        ' units short of vertex(1).
        Dim vertex0 As New SdoPoint(vertex(1).X + lineUnitVec.X * vertexOffset, vertex(1).Y + lineUnitVec.Y * vertexOffset)
        Dim ptL1 As New SdoPoint(vertex(0).X + boxWidthHalfVec.X, vertex(0).Y + boxWidthHalfVec.Y)
        Dim ptL2 As New SdoPoint(vertex(0).X - boxWidthHalfVec.X, vertex(0).Y - boxWidthHalfVec.Y)
        Dim ptR1 As New SdoPoint(vertex0.X - boxWidthHalfVec.X, vertex0.Y - boxWidthHalfVec.Y)
        Dim ptR2 As New SdoPoint(vertex0.X + boxWidthHalfVec.X, vertex0.Y + boxWidthHalfVec.Y)
        ' Returns five points with ptL1 repeated to close the outline. For vertex(0) (0,0) and
        ' vertex(1) (20,0) this gives (0,3), (0,-3), (15,-3), (15,3), (0,3), a 15 by 6 rectangle.
        Return New List(Of SdoPoint) From {ptL1, ptL2, ptR1, ptR2, ptL1}
    End Function

    ''' <summary>
    ''' ベクトルを回転
    ''' </summary>
    ''' <param name="vertex">回転させるベクトル座標</param>
    ''' <param name="centerPoint">回転中心ベクトル座標</param>
    ''' <param name="angle">回転角度</param>
    Private Function CalcRotateVertex(vertex As SdoPoint, centerPoint As SdoPoint, angle As Double) As SdoPoint
        ' Moves the point so the centre is the origin, applies the 2x2 rotation matrix, then moves
        ' it back. Rotating (20,0) about (0,0) by 90 gives about (0,20).
        Dim cVertex As New SdoPoint(vertex.X - centerPoint.X, vertex.Y - centerPoint.Y)
        Dim rotRad(1, 1) As Double
        Dim rad As Double = SdoMath.Radians(angle)
        rotRad(0, 0) = Math.Cos(rad)
        rotRad(0, 1) = Math.Sin(rad) * -1.0
        rotRad(1, 0) = Math.Sin(rad)
        rotRad(1, 1) = Math.Cos(rad)
        ' The result is built in the function's implicit return variable, which is returned when
        ' the function ends.
        With CalcRotateVertex
            .X = rotRad(0, 0) * cVertex.X + rotRad(0, 1) * cVertex.Y
            .Y = rotRad(1, 0) * cVertex.X + rotRad(1, 1) * cVertex.Y
            .X += centerPoint.X
            .Y += centerPoint.Y
        End With
    End Function

    ''' <summary>
    ''' 始点から終点への単位ベクトルを算出
    ''' </summary>
    ''' <param name="startPin">起点ベクトル</param>
    ''' <param name="endPin">終点ベクトル</param>
    ''' <returns>単位ベクトル</returns>
    Private Function GetUnitVector(startPin As SdoPoint, endPin As SdoPoint) As SdoPoint
        Dim vec As New SdoPoint(endPin.X - startPin.X, endPin.Y - startPin.Y)
        Dim l As Double = Math.Sqrt(vec.X * vec.X + vec.Y * vec.Y)
        ' Coincident points give a length of 0; dividing by 1 instead returns (0,0) rather than
        ' dividing by zero.
        If l <= 0 Then l = 1.0

        Return New SdoPoint(vec.X / l, vec.Y / l)
    End Function

End Class
