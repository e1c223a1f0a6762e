' Draws the connection wiring for a CAD export drawing page: leaders and labels linking flow
' selectors and shutoff valves to indoor units, pull-box symbols, five-stroke line marks, and the
' shared wire renderer. The connected-line routines build a point path from an indoor unit's shape
' to the device, pass it through ProcessPointList, and hand it to drawingWiring, which draws each
' pair of consecutive points as its own polyline. The unconnected and multi-unit routines add
' polylines directly on AbLineLayerName, mark them with AddMarkForPowerSupplyWiring and label them
' with AddText. Shapes come from _sysShapeDic, which must already hold the drawn objects, and
' layers are found by their text through page.Layers.ItemOfText.
Imports System.Drawing
Imports Belnedex.CadDrawing
Imports Belnedex.CadDrawing.Logic
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.BaseCollections
Imports TD.TDApp

Partial Public Class CadDataExportDrawingPage
#Region " Constants "

#End Region

#Region " Fields "

#End Region

    ''' <summary>
    ''' Decides whether a comment is drawn for the current view. Select Case True takes the first
    ''' view flag that is set. ViewPiping falls straight to Return True. ViewControlWiring and
    ''' ViewPowerWiring apply the same filter. When no flag is set, every comment is drawn.
    ''' </summary>
    Private Function IsDrawComment(ByVal com As Comment) As Boolean
        Select Case True
            Case Me.ViewPiping
                'OKなので下へ
            Case Me.ViewControlWiring
                ' In the wiring views, only the model-number comment of an outdoor or indoor unit
                ' survives; any other status on those owners is hidden.
                If TypeOf com.OwnerObject Is OutdoorUnit AndAlso com.Status <> CommentStatusKeys.OU_ModelNumber Then
                    Return False
                End If
                If TypeOf com.OwnerObject Is IndoorUnit AndAlso com.Status <> CommentStatusKeys.IU_ModelNumber Then
                    Return False
                End If
                ' Branch, header joint and tube comments belong to piping, so the wiring views
                ' suppress all of them.
                If TypeOf com.OwnerObject Is Branch Then
                    Return False
                End If
                If TypeOf com.OwnerObject Is HeaderJoint Then
                    Return False
                End If
                If TypeOf com.OwnerObject Is Tube Then
                    Return False
                End If
            Case Me.ViewPowerWiring
                If TypeOf com.OwnerObject Is OutdoorUnit AndAlso com.Status <> CommentStatusKeys.OU_ModelNumber Then
                    Return False
                End If
                If TypeOf com.OwnerObject Is IndoorUnit AndAlso com.Status <> CommentStatusKeys.IU_ModelNumber Then
                    Return False
                End If
                If TypeOf com.OwnerObject Is Branch Then
                    Return False
                End If
                If TypeOf com.OwnerObject Is HeaderJoint Then
                    Return False
                End If
                If TypeOf com.OwnerObject Is Tube Then
                    Return False
                End If
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Picks the layer for a power-supply object. The 特殊 colour type goes to
    ''' PowerSupplyOULayerName, and every other colour type goes to PowerSourceLayerName.
    ''' </summary>
    Private Function GetPowerSupplyObjectUseLayerName(ByVal drawColorType As TubingSystem.PowerBaseData.ColorType) As String
        If drawColorType = TubingSystem.PowerBaseData.ColorType.特殊 Then
            Return PowerSupplyOULayerName
        End If
        Return PowerSourceLayerName
    End Function

    ''' <summary>
    ''' PullBoxシェープを配置
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AddPulBox(ByVal page As SdoPage, ByVal pt As SdoPoint, ByVal layerKey As String) As SdoShape

        ' The pull box is a 15 by 15 square with both diagonals drawn through it, grouped so it
        ' moves as one symbol.
        Dim pbSize As New SdoSize(15, 15)
        Dim rect As SdoShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(pbSize.Width, pbSize.Height))
        Dim gsps As New SdoShapeList

        Me.InitializeShape(rect, layerKey)
        ' The rectangle is pinned at its left-middle, so pt marks the point where the box touches
        ' the wire it sits on.
        rect.Pin = pt
        rect.PinType = SdoShapePinTypes.LeftMiddle
        rect.Refresh()

        gsps.Add(rect)

        Dim sl1 As SdoLineShape = page.Shapes.AddLine(New SdoPoint(0, 0), New SdoPoint(pbSize.Width, pbSize.Height))

        Me.InitializeShape(sl1, layerKey)
        sl1.Pin = pt
        sl1.Refresh()
        gsps.Add(sl1)

        ' The second diagonal runs from the lower-left corner to the upper-right, so together with
        ' sl1 it forms a cross inside the square.
        Dim sl2 As SdoLineShape = page.Shapes.AddLine(New SdoPoint(0, pbSize.Height), New SdoPoint(pbSize.Width, 0))
        Me.InitializeShape(sl2, layerKey)
        sl2.Pin = pt
        sl2.Refresh()
        gsps.Add(sl2)

        ' The group is assigned to the layer found by the text in layerKey, with its key cast to
        ' an integer as AddGroup expects.
        Dim layerKeys As GlobalModule.ReservedLayerKeys = page.Layers.ItemOfText(layerKey).Key
        Return page.Shapes.AddGroup(gsps, CInt(layerKeys))
    End Function

    '''' <summary>
    '''' 接続されているFlowSelectorシリーズの連線を描画する
    '''' </summary>
    '''' <param name="page"></param>
    '''' <param name="drawLayerName"></param>
    '''' <param name="flowSelectorInstance"></param>
    '''' <param name="indoorShape"></param>
    '''' <remarks></remarks>
    Private Sub drawSingleFSSeries3ConnectLine(ByVal page As SdoPage, _
                               ByVal drawLayerName As String, _
                               ByVal flowSelectorInstance As FlowSelector, _
                               ByVal indoorShape As SdoShape)

        Dim layerKey As GlobalModule.ReservedLayerKeys = page.Layers.ItemOfText(drawLayerName).Key
        Dim lines As New List(Of List(Of Point))

        Dim fsPt As SdoPoint = flowSelectorInstance.Shape.Pin
        Dim iduPt As SdoPoint = indoorShape.Pin

        ''Ins何台の、何台に繋がっている場合、個別に繋がっている連線を描画
        Dim iduShape As SdoShape = indoorShape
        ' When the passed shape carries an IndoorUnit in Tag, the registered shape from
        ' _sysShapeDic supplies the height. The indexer needs the unit to be registered there.
        Dim currentIDU As IndoorUnit = TryCast(indoorShape.Tag, IndoorUnit)
        If currentIDU IsNot Nothing Then
            iduShape = Me._sysShapeDic(currentIDU)
        End If

        Dim points As New SdoPointCollection

        'パイピングを描画
        Dim ponitLine As SdoPoint
        ' The running point starts at the indoor unit pin, moves by half the shape height and 5 to
        ' the right, then 30 to the left and 10 further. With pin (100,200) and height 40 it goes
        ' to (105,220), then (75,230).
        ponitLine = iduPt
        ponitLine.Y += iduShape.Height / 2
        ponitLine.X += 5
        points.Add(ponitLine)

        ponitLine.X -= 30
        ponitLine.Y += 10
        points.Add(ponitLine)

        Dim startFS As SdoPoint = ponitLine
        ' The third vertex keeps the X of the previous one and drops vertically to the flow
        ' selector's edge, at pin Y minus half its height.
        ponitLine.Y = flowSelectorInstance.Shape.Pin.Y - flowSelectorInstance.Shape.Height / 2
        points.Add(ponitLine)

        '文字の描画
        Me.drawWiringText(page, _
                          ponitLine.X + 12, _
                          ponitLine.Y - 12, _
                          "CN", drawLayerName)

        Dim offsetValue As Integer = 10
        startFS.Y += (ponitLine.Y - startFS.Y) / 2

        Dim tempValue As Double = iduPt.Y + (offsetValue * 10) - startFS.Y
        If tempValue <= 0 AndAlso Math.Abs(tempValue) <= 10 Then
            startFS.Y += 10
        End If


        If iduShape.Height >= 50 Then
            startFS.Y += 2
        End If

        ' The path ends at the flow selector pin itself. ProcessPointList then receives both
        ' shapes to adjust the collected points before they become integer Points.
        ponitLine.X = flowSelectorInstance.Shape.Pin.X
        ponitLine.Y = flowSelectorInstance.Shape.Pin.Y
        points.Add(ponitLine)

        Dim line As New List(Of Point)
        'Line用にPointを生成
        Me.ProcessPointList(flowSelectorInstance.Shape, iduShape, points)
        For i As Integer = 0 To points.Count - 1
            line.Add(points.Item(i).ToPoint)
        Next
        lines.Add(line)

        ' drawingWiring takes a list of paths; this call passes a single path, so each consecutive
        ' pair of its vertices becomes one segment on drawLayerName.
        Me.drawingWiring(page, drawLayerName, lines)

    End Sub

    ''' <summary>
    ''' 未接続FlowSelector AB線描画
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="fs"></param>
    ''' <remarks></remarks>
    Private Sub drawSingleFSSeries3NotConnectLine(ByVal page As SdoPage, ByVal fs As FlowSelector, ByVal idu As IndoorUnit)
        Dim lines As New List(Of Point)
        Dim sp As Point
        Dim i As Integer = 0

        ' The label reads "FS{series}:{key}", with the series taken from the master's SeriesKey
        ' and 0 when the flow selector has no master.
        If (fs.Master IsNot Nothing) Then
            i = fs.Master.SeriesKey
        End If

        Dim idxText As String = String.Format("FS{0}:{1}", i, fs.Key)
        ' Each half is drawn only when its object has a shape in _sysShapeDic, so a missing flow
        ' selector or indoor shape skips that leader without error.
        If Me._sysShapeDic.ContainsKey(fs) Then
            Dim shapeFs As SdoShape = Me._sysShapeDic.Item(fs)
            lines.Clear()
            Dim offset As Integer = CInt(shapeFs.Height / 2)
            ' The flow selector leader starts at the shape's bottom-centre (pin Y plus half
            ' height), bends to pin + (10, 30), then runs 50 further along X. CInt rounds each
            ' coordinate to the nearest integer.
            sp = New Point(CInt(shapeFs.Pin.X), CInt(shapeFs.Pin.Y + offset))
            lines.Add(sp)
            sp = New Point(CInt(shapeFs.Pin.X + 10), CInt(shapeFs.Pin.Y + 30))
            lines.Add(sp)
            sp.X += 50
            lines.Add(sp)
            Dim l As SdoPolylineShape = page.Shapes.AddPolyline
            InitializeShape(l, AbLineLayerName)
            l.Vertexes.Add(New SdoPoint(lines(0).X, lines(0).Y))
            l.Vertexes.Add(New SdoPoint(lines(1).X, lines(1).Y))
            l.Vertexes.Add(New SdoPoint(lines(2).X, lines(2).Y))
            l.Refresh()
            Me.AddMarkForPowerSupplyWiring(l, CadDataExportDrawingPage.WireTypeKeys.二本, AbLineLayerName)

            ' The AB text and the index text are centred on the midpoint of the segment returned
            ' by GetMaxDistanceLine, 10 units on either side of it in Y.
            Dim ld As SdoLine = l.Vertexes.GetMaxDistanceLine(False)
            Dim mPoint As SdoPoint = ld.GetMiddlePoint
            Dim ptext As SdoTextShape = Me.AddText(page, ABStr, AbLineLayerName, New SdoPoint(mPoint.X, mPoint.Y + 10), SdoShapePinTypes.CenterBottom)
            ptext.Refresh()

            Dim itext As SdoTextShape = Me.AddText(page, idxText, AbLineLayerName, New SdoPoint(mPoint.X, mPoint.Y - 10), SdoShapePinTypes.CenterTop)
            itext.Refresh()
        End If

        If Me._sysShapeDic.ContainsKey(idu) Then
            Dim iduShape As SdoShape = Me._sysShapeDic.Item(idu)
            lines.Clear()
            Dim offset As Integer = CInt(iduShape.Height / 2)
            ' The indoor leader mirrors the flow selector one. It starts at pin Y minus half the
            ' height, bends to pin + (-10, -20), then runs 50 the other way along X.
            sp = New Point(CInt(iduShape.Pin.X), CInt(iduShape.Pin.Y - offset))
            lines.Add(sp)
            sp = New Point(CInt(iduShape.Pin.X - 10), CInt(iduShape.Pin.Y - 20))
            lines.Add(sp)
            sp.X -= 50
            lines.Add(sp)
            Dim l As SdoPolylineShape = page.Shapes.AddPolyline
            InitializeShape(l, AbLineLayerName)
            l.Vertexes.Add(New SdoPoint(lines(0).X, lines(0).Y))
            l.Vertexes.Add(New SdoPoint(lines(1).X, lines(1).Y))
            l.Vertexes.Add(New SdoPoint(lines(2).X, lines(2).Y))
            l.Refresh()
            Me.AddMarkForPowerSupplyWiring(l, CadDataExportDrawingPage.WireTypeKeys.二本, AbLineLayerName)

            Dim ld As SdoLine = l.Vertexes.GetMaxDistanceLine(False)
            Dim mPoint As SdoPoint = ld.GetMiddlePoint
            Dim atext As SdoTextShape = Me.AddText(page, ABStr, AbLineLayerName, New SdoPoint(mPoint.X, mPoint.Y + 10), SdoShapePinTypes.CenterBottom)
            atext.Refresh()

            Dim itext As SdoTextShape = Me.AddText(page, idxText, AbLineLayerName, New SdoPoint(mPoint.X, mPoint.Y - 10), SdoShapePinTypes.CenterTop)
            itext.Refresh()
        End If
    End Sub

    '''' <summary>
    '''' 接続されているFlowSelectorシリーズの連線を描画する
    '''' </summary>
    '''' <param name="page"></param>
    '''' <param name="fs"></param>
    '''' <param name="idus"></param>
    '''' <remarks></remarks>
    Private Sub drawMltiFSConnectLine(ByVal page As SdoPage, ByVal fs As FlowSelector, ByVal idus As List(Of IndoorUnit))


        Dim lines As New List(Of Point)

        ' modValue is the 10-unit spacing used to stagger the leaders, so each indoor unit's wire
        ' runs on its own track.
        Dim modValue As Integer = 10
        Dim idx As Integer = 0
        Dim fShape As SdoShape = Nothing
        Dim fsPt As Point
        Dim iduPt As Point

        If Me._sysShapeDic.ContainsKey(fs) Then
            fShape = Me._sysShapeDic.Item(fs)
            ' fsPt is the flow selector's corner at pin − width/2, pin + height/2. iduPt sits 10
            ' past the opposite edge, and its Y lies (count + 2) × 10 below fsPt. With three units
            ' and fsPt.Y = 100, iduPt.Y = 150.
            fsPt = New Point(fShape.Pin.X - fShape.Width / 2, fShape.Pin.Y + fShape.Height / 2)
            iduPt = New Point(fShape.Pin.X + fShape.Width / 2 + modValue, fsPt.Y + ((idus.Count + 2) * modValue))
        End If
        For Each iu As IndoorUnit In idus
            ' idx is incremented before the Nothing check, so a null entry still takes its slot
            ' and the numbering of later units matches their list position.
            idx += 1
            If iu Is Nothing Then
                Continue For
            End If
            If fShape IsNot Nothing Then
                lines.Clear()
                ' For unit idx the wire leaves fsPt shifted idx × 10 in X, turns at iduPt.Y − idx
                ' × 10, and runs to iduPt.X. With fsPt (50,100) and three units, unit 1 turns at
                ' (60,140) and unit 2 at (70,130), so the tracks do not cross.
                Dim sp As Point = fsPt
                sp.X = sp.X + CInt(idx * modValue)
                lines.Add(sp)
                sp.Y = CInt(iduPt.Y - idx * modValue)
                lines.Add(sp)
                sp.X = iduPt.X
                lines.Add(sp)
                ' The vertical leg and the horizontal leg are separate polylines. Only the
                ' horizontal leg gets the 二本 wire mark.
                Dim l As SdoPolylineShape = page.Shapes.AddPolyline
                InitializeShape(l, AbLineLayerName)
                l.Vertexes.Add(New SdoPoint(lines(0).X, lines(0).Y))
                l.Vertexes.Add(New SdoPoint(lines(1).X, lines(1).Y))
                l.Refresh()

                l = page.Shapes.AddPolyline
                InitializeShape(l, AbLineLayerName)
                l.Vertexes.Add(New SdoPoint(lines(1).X, lines(1).Y))
                l.Vertexes.Add(New SdoPoint(lines(2).X, lines(2).Y))
                l.Refresh()
                Me.AddMarkForPowerSupplyWiring(l, CadDataExportDrawingPage.WireTypeKeys.二本, AbLineLayerName)

                ' The label "{fs.Key}-{idx}" is placed 20 units past the end of the horizontal
                ' leg. The same text is repeated at the indoor unit, so the two ends can be
                ' matched.
                Dim idxText As String = String.Format("{0}-{1}", fs.Key, idx)
                Dim fsText As SdoTextShape = Me.AddText(page, idxText, AbLineLayerName, New SdoPoint(lines(2).X + 20, lines(2).Y), SdoShapePinTypes.CenterMiddle)
                fsText.Refresh()
            End If

            ' The indoor leader is drawn even when the flow selector has no shape. It uses the
            ' same geometry as the unconnected case, with the text positions shifted a further 5
            ' or 10 along X.
            If Me._sysShapeDic.ContainsKey(iu) Then
                Dim iduShape As SdoShape = Me._sysShapeDic.Item(iu)
                lines.Clear()
                Dim offset As Integer = CInt(iduShape.Height / 2)
                Dim sp As New Point(CInt(iduShape.Pin.X), CInt(iduShape.Pin.Y - offset))
                lines.Add(sp)
                sp = New Point(CInt(iduShape.Pin.X - 10), CInt(iduShape.Pin.Y - 20))
                lines.Add(sp)
                sp.X -= 50
                lines.Add(sp)
                Dim l As SdoPolylineShape = page.Shapes.AddPolyline
                InitializeShape(l, AbLineLayerName)
                l.Vertexes.Add(New SdoPoint(lines(0).X, lines(0).Y))
                l.Vertexes.Add(New SdoPoint(lines(1).X, lines(1).Y))
                l.Vertexes.Add(New SdoPoint(lines(2).X, lines(2).Y))
                l.Refresh()
                Me.AddMarkForPowerSupplyWiring(l, CadDataExportDrawingPage.WireTypeKeys.二本, AbLineLayerName)

                Dim ld As SdoLine = l.Vertexes.GetMaxDistanceLine(False)
                Dim mPoint As SdoPoint = ld.GetMiddlePoint
                Dim atext As SdoTextShape = Me.AddText(page, ABStr, AbLineLayerName, New SdoPoint(mPoint.X - 5, mPoint.Y + 10), SdoShapePinTypes.CenterBottom)
                atext.Refresh()

                Dim idxText As String = String.Format("{0}-{1}", fs.Key, idx)
                Dim itext As SdoTextShape = Me.AddText(page, idxText, AbLineLayerName, New SdoPoint(mPoint.X - 10, mPoint.Y + 20), SdoShapePinTypes.CenterTop, 0.7)
                itext.Refresh()

            End If
        Next
    End Sub

    ''' <summary>
    ''' Follows the same path construction as drawSingleFSSeries3ConnectLine, with the shutoff
    ''' valve's shape in place of the flow selector's: it drops from the indoor unit, runs down to
    ''' the valve's edge with a "CN" label, and ends at the valve pin.
    ''' </summary>
    Private Sub drawShutoffValveConnectLine(ByVal page As SdoPage, ByVal drawLayerName As String, _
                                ByVal shutoffValveInstance As ShutoffValve, _
                                ByVal indoorShape As SdoShape)
        Dim layerKey As GlobalModule.ReservedLayerKeys = page.Layers.ItemOfText(drawLayerName).Key
        Dim lines As New List(Of List(Of Point))

        Dim fsPt As SdoPoint = shutoffValveInstance.Shape.Pin
        Dim iduPt As SdoPoint = indoorShape.Pin

        ''Ins何台の、何台に繋がっている場合、個別に繋がっている連線を描画
        Dim iduShape As SdoShape = indoorShape
        ' As in the flow selector version, a tagged IndoorUnit must be registered in _sysShapeDic,
        ' or the indexer throws.
        Dim currentIDU As IndoorUnit = TryCast(indoorShape.Tag, IndoorUnit)
        If currentIDU IsNot Nothing Then
            iduShape = Me._sysShapeDic(currentIDU)
        End If

        Dim points As New SdoPointCollection

        'パイピングを描画
        Dim ponitLine As SdoPoint
        ponitLine = iduPt
        ponitLine.Y += iduShape.Height / 2
        ponitLine.X += 5
        points.Add(ponitLine)

        ponitLine.X -= 30
        ponitLine.Y += 10
        points.Add(ponitLine)

        Dim startFS As SdoPoint = ponitLine
        ponitLine.Y = shutoffValveInstance.Shape.Pin.Y - shutoffValveInstance.Shape.Height / 2
        points.Add(ponitLine)

        '文字の描画
        Me.drawWiringText(page, _
                          ponitLine.X + 12, _
                          ponitLine.Y - 12, _
                          "CN", drawLayerName)

        Dim offsetValue As Integer = 10
        startFS.Y += (ponitLine.Y - startFS.Y) / 2

        Dim tempValue As Double = iduPt.Y + (offsetValue * 10) - startFS.Y
        If tempValue <= 0 AndAlso Math.Abs(tempValue) <= 10 Then
            startFS.Y += 10
        End If


        If iduShape.Height >= 50 Then
            startFS.Y += 2
        End If

        ponitLine.X = shutoffValveInstance.Shape.Pin.X
        ponitLine.Y = shutoffValveInstance.Shape.Pin.Y
        points.Add(ponitLine)

        Dim line As New List(Of Point)
        'Line用にPointを生成
        Me.ProcessPointList(shutoffValveInstance.Shape, iduShape, points)
        For i As Integer = 0 To points.Count - 1
            line.Add(points.Item(i).ToPoint)
        Next
        lines.Add(line)

        Me.drawingWiring(page, drawLayerName, lines)

    End Sub

    ''' <summary>
    ''' Draws five short parallel strokes, starting at targetPos and stepping by lineSpace.
    ''' </summary>
    Private Sub drawLine5Mark(ByVal page As SdoPage, _
                      ByVal drawLayerName As String, _
                      ByVal targetPos As Point, _
                      ByVal lineSpace As Integer, _
                      Optional ByVal markType As AutoWiring.LineMarkType = AutoWiring.LineMarkType.Horizontal)

        Dim layerKeys As GlobalModule.ReservedLayerKeys = page.Layers.ItemOfText(drawLayerName).Key

        Dim lineAngleDec As Decimal = 0
        Dim sPoint As Point = targetPos
        Dim space As New Point(0, 0)
        ' Horizontal marks lean at 45° and step along +X. Vertical marks lean at 70° and step
        ' along −Y. Any other markType leaves the angle and the step at 0, so all five strokes
        ' fall on one spot as a vertical tick.
        Select Case markType
            Case AutoWiring.LineMarkType.Horizontal
                lineAngleDec = 45
                space.X = lineSpace
            Case AutoWiring.LineMarkType.Vertical
                lineAngleDec = 70
                space.Y = -lineSpace
        End Select
        Dim lineRanian As Double = lineAngleDec * Math.PI / 180

        Dim lineLength As Integer = 2
        ' Each stroke is centred on sPoint with a half-length of 2, using sin for the X offset and
        ' cos for the Y offset. At 45° both offsets are about 1.41. At 70° they are about 1.88 and
        ' 0.68.
        Dim ySpaceAdd As Double = Math.Sin(lineRanian) * lineLength
        Dim xSpaceAdd As Double = Math.Cos(lineRanian) * lineLength
        For i As Integer = 0 To 4
            Dim line As SdoShape = page.Shapes.AddPolyline(layerKeys)
            line.Vertexes.Add(sPoint.X + ySpaceAdd, sPoint.Y + xSpaceAdd)
            line.Vertexes.Add(sPoint.X - ySpaceAdd, sPoint.Y - xSpaceAdd)
            line.LineWidth = 1
            line.LinePrintWidth.Items.Clear()
            line.LineStyle = Drawing2D.DashStyle.Solid
            line.Refresh()

            sPoint += space
        Next
    End Sub

    ''' <summary>
    ''' Renders each path in lines as separate two-vertex polylines, one per pair of consecutive
    ''' points. A one-point path draws nothing, and an empty inner list fails at Item(0).
    ''' </summary>
    Protected Sub drawingWiring(ByVal page As SdoPage, ByVal drawLayerName As String, ByVal lines As List(Of List(Of Point)), Optional ByVal manualWires As List(Of ControlWire) = Nothing, Optional ByVal oderBack As Boolean = False)
        Dim layerKeys As GlobalModule.ReservedLayerKeys = page.Layers.ItemOfText(drawLayerName).Key

        Dim l As SdoPolylineShape = Nothing
        Dim sp As Point
        Dim ep As Point
        ' Manual wires take effect only when the list is non-empty and holds exactly one wire per
        ' path, since they are matched to paths by index.
        Dim hasManualWire As Boolean = manualWires IsNot Nothing AndAlso manualWires.Any AndAlso lines.Count = manualWires.Count
        Dim idx As Integer = 0

        For Each line As List(Of Point) In lines
            sp = line.Item(0)

            Dim wire As SdoPolylineShape = Nothing

            If hasManualWire Then
                wire = manualWires(idx).Shape
                idx += 1
            End If

            ' sp carries the previous endpoint forward, so the segments join end to end. For
            ' points A, B, C the loop draws A–B and then B–C.
            For i As Integer = 1 To line.LongCount - 1
                ep = line.Item(i)
                l = page.Shapes.AddPolyline(layerKeys)
                l.Vertexes.Add(sp.X, sp.Y)
                l.Vertexes.Add(ep.X, ep.Y)

                ' The tip styles are copied from the matching manual wire and scaled down to 0.03.
                ' They are applied to every segment of the path, not just its first and last.
                If hasManualWire AndAlso wire IsNot Nothing Then
                    l.LineStartTipPointStyleInfo.Import(wire.LineStartTipPointStyleInfo)
                    l.LineStartTipPointStyleInfo.ScaleHeight = 0.03
                    l.LineStartTipPointStyleInfo.ScaleWidth = 0.03
                    l.LineEndTipPointStyleInfo.Import(wire.LineEndTipPointStyleInfo)
                    l.LineEndTipPointStyleInfo.ScaleHeight = 0.03
                    l.LineEndTipPointStyleInfo.ScaleWidth = 0.03
                End If

                l.LineWidth = 1
                l.LinePrintWidth.Items.Clear()
                l.LineStyle = Drawing2D.DashStyle.Solid

                ' When oderBack is set, each segment gets ZOrder(1) before Refresh.
                If oderBack Then
                    l.ZOrder(1)
                End If

                l.Refresh()

                sp = ep
            Next
        Next
    End Sub

End Class
