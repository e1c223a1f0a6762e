' Turns lists of points into drawn and registered shapes, and draws the annotations that sit
' around indoor and outdoor units. Each consecutive point pair becomes its own control wire or
' decoration line in the _ts system. drawModelNo copies an indoor unit's model-number comment, its
' lead line and a room-name text. The two draw routines place a leak-detector icon and
' remote-controller images with model text, AB labels and wiring. The remote-controller code
' collects wire segments per indoor shape in a list that is handed to drawingWiring once at the
' end; shared settings such as mainLayer, decorationLayer, lineWidth and _remoteControlSize fix
' layers and sizes.
Imports System.Drawing.Drawing2D
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.DrawingObjects
Partial Public Class AutoWiring
#Region "定数"
#Region "自動配管系"
#End Region
#End Region

#Region "メンバー変数"
#End Region

#Region "自動配線"

    ''' <summary>
    ''' 制御配線の線分を配管システムに登録する
    ''' </summary>
    ''' <param name="layer"></param>
    ''' <param name="lines"></param>
    ''' <param name="lineColor"></param>
    ''' <param name="floorkey"></param>
    ''' <remarks></remarks>
    Protected Sub drawingWiringAddControlWire(ByVal layer As ReservedLayerKeys, ByVal lines As List(Of List(Of Point)), ByVal lineColor As Color, ByVal floorkey As Integer)
        ' Both variables are replaced through ByRef by InitializeControlWire for every segment, so
        ' each segment gets a new ControlWire and a new polyline shape rather than one shape per
        ' polyline.
        Dim plg As SdoPolylineShape = Nothing
        Dim wr As ControlWire = Nothing
        ' Each inner list is one polyline, and a list of n points gives n-1 wires; for example, 3
        ' points give 2 wires and 1 point gives none. Every inner list needs at least one point,
        ' because line(0) is read before the loop.
        For Each line In lines
            Dim prevPoint As Point = line(0)
            For i As Integer = 1 To line.LongCount() - 1
                Dim nextPoint As Point = line(i)

                ' This call must come before the property settings below, because it creates the
                ' wire and shape they write to.
                InitializeControlWire(wr, plg)
                ' The wire takes the caller's floor key, even though InitializeControlWire placed
                ' the shape on the active floor's layer.
                wr.FloorKey = floorkey
                ' This overrides the layer chosen in InitializeControlWire (the active-floor
                ' version of mainLayer) with the layer the caller asked for.
                plg.LayerKey = layer
                plg.Vertexes.Add(prevPoint.X, prevPoint.Y)
                plg.Vertexes.Add(nextPoint.X, nextPoint.Y)

                plg.LineColor = lineColor
                plg.LineWidth = lineWidth
                plg.LinePrintWidth.Items.Clear()
                plg.LineStyle = DashStyle.Solid

                ' Refresh comes after all vertex and style settings, so the shape is redrawn once
                ' in its final form.
                plg.Refresh()

                ' This runs last, after the shape is fully set up and refreshed.
                wr.TakeInShapeParam()
                ' The end point becomes the start of the next segment, so segments join end to
                ' end.
                prevPoint = nextPoint
            Next
        Next
    End Sub

    ''' <summary>
    ''' 制御配線コレクションに新規作成したコントロールワイヤーを追加する
    ''' </summary>
    ''' <param name="wr"></param>
    ''' <param name="shape"></param>
    ''' <remarks></remarks>
    Private Sub InitializeControlWire(ByRef wr As ControlWire, ByRef shape As SdoShape)
        ' The new wire is added to _ts.ControlWires first; the shape is then created on the page
        ' for the active floor's main layer.
        wr = _ts.ControlWires.Add()
        shape = _ts.SdoPage.Shapes.AddPolyline(_ts.ConvertToActiveFloorLayerKey(mainLayer))
        ' Wire and shape point to each other: the shape's Tag holds the wire and wr.Shape holds
        ' the shape.
        shape.Tag = wr
        wr.Shape = shape
        _ts.InitializeSpgSdoPolylineShape(shape, InputModeTypes.操作配線, 0)
    End Sub
#End Region

#Region "直吹き吸込口配線"

    ''' <summary>
    ''' 装飾配線の線分を配管システムに登録する
    ''' </summary>
    ''' <param name="layer"></param>
    ''' <param name="lines"></param>
    ''' <param name="lineColor"></param>
    ''' <param name="floorkey"></param>
    ''' <remarks></remarks>
    Protected Sub drawingWiringAddDecorationLine(ByVal layer As ReservedLayerKeys, ByVal lines As List(Of List(Of Point)), ByVal lineColor As Color, ByVal floorkey As Integer)
        Dim line As TubingSystem.DecorationLineData = Nothing
        ' isGray is True only for Color.Brown. With System.Drawing.Color equality, a colour built
        ' from the same ARGB value but not the named Brown compares unequal, so it gives False.
        Dim isGray As Boolean = If(lineColor = Color.Brown, True, False)
        For Each wirings In lines
            Dim prevPoint As Point = wirings(0)
            For i As Integer = 1 To wirings.LongCount() - 1
                Dim nextPoint As Point = wirings(i)

                ' The constructor gets the segment ends and _ts.ActiveFloorKey; the floor key is
                ' then replaced by the caller's floorkey two lines below.
                line = New TubingSystem.DecorationLineData(_ts.SdoPage, prevPoint.X, prevPoint.Y, nextPoint.X, nextPoint.Y, isGray, _ts.ActiveFloorKey)
                ' The line is registered in DecorationLineDataList before its shape is styled, so
                ' the list holds it even before the styling steps below run.
                _ts.DecorationLineDataList.Add(line)
                line.FloorKey = floorkey

                ' The line's own shape is styled in place with the same settings as a control
                ' wire, except that no separate wire object is involved.
                Dim shape As SdoShape = line.Shape
                shape.LayerKey = layer
                shape.Vertexes.Add(prevPoint.X, prevPoint.Y)
                shape.Vertexes.Add(nextPoint.X, nextPoint.Y)
                shape.LineColor = lineColor
                shape.LineWidth = lineWidth
                shape.LinePrintWidth.Items.Clear()
                shape.LineStyle = DashStyle.Solid
                shape.Refresh()

                prevPoint = nextPoint
            Next
        Next
    End Sub

#Region "モデル名・伝送アダプター"

    ''' <summary>
    ''' 室内機のモデル名を描画
    ''' 伝送アダプターもあればモデル名横に描画
    ''' </summary>
    ''' <param name="shape">参照用のモデル図形</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function drawModelNo(shape As SdoShape, Optional isIuReport As Boolean = False) As List(Of SdoShape)
        Dim shapes As New List(Of SdoShape)
        ' Matching is by reference on Tag. If shape.Tag is Nothing, comments whose shape has no
        ' Tag also match.
        Dim modelComments = _ts.Comments.Where(Function(c) c.Shape.Tag Is shape.Tag)

        If modelComments.Any = True Then
            ' Only the first matching comment is copied; any others are ignored.
            Dim modelc = modelComments.First
            ' AddShapeCopy returns a collection. Each copy gets its own lead line and room-name
            ' handling, and every created shape goes into the returned list.
            For Each modelNo In _ts.SdoPage.Shapes.AddShapeCopy(modelc.Shape)
                modelNo.LayerKey = mainLayer
                modelNo.MoveLocked = True
                modelNo.Refresh()
                shapes.Add(modelNo)

                If Not modelc.LeadLine Is Nothing Then
                    Dim leadLine = _ts.SdoPage.Shapes.AddShapeCopy(modelc.LeadLine).First
                    leadLine.LayerKey = decorationLayer
                    ' Vertex 1 of the copied lead line is moved to (Pin.X + Width/2, Pin.Y -
                    ' Height) of the copied model text; for example, pin (100,200), width 40 and
                    ' height 10 give (120,190).
                    leadLine.MoveVertexePoint(1, New SdoPoint((modelNo.Pin.X + modelNo.Width / 2), modelNo.Pin.Y - modelNo.Height))
                    leadLine.MoveLocked = True
                    leadLine.Refresh()
                    shapes.Add(leadLine)
                End If

                Dim iu As IndoorUnit = Nothing
                If Not shape.Tag Is Nothing Then
                    iu = TryCast(shape.Tag, IndoorUnit)
                    ' A room name is drawn only when the tag is an IndoorUnit with a Room and a
                    ' non-empty RoomName.
                    If Not iu Is Nothing AndAlso Not iu.Room Is Nothing AndAlso Not String.IsNullOrEmpty(iu.RoomName) Then
                        ' The room-name comment is the one owned by this indoor unit and flagged
                        ' BelongToRoom.
                        Dim modelRn = _ts.Comments.Where(Function(c) c.OwnerObject Is iu AndAlso c.BelongToRoom = True).FirstOrDefault
                        If Not modelRn Is Nothing Then
                            If isIuReport = True Then
                                ' In report mode the whole layer of that comment is hidden, not
                                ' just its shape, so the redrawn red text below replaces it.
                                modelRn.Shape.Layer.Visible = False
                            End If

                            ' The text is anchored at the copy's pin, moved by its height; for
                            ' example, pin (100,200) and height 10 give (100,190).
                            Dim pt As New SdoPoint(modelNo.Pin.X, modelNo.Pin.Y)
                            pt.Y -= modelNo.Height


                            Dim flg As Boolean = False
                            ' With a TCC adapter shown, the text moves 40 units right and flg
                            ' shortens the name limit below.
                            If iu.ViewTCCAdapter Then
                                pt.X += 40
                                flg = True
                            End If
                            Dim targetLayer = mainLayer

                            ' This guard stops a second room-name text when the main layer already
                            ' has a text shape tagged with this indoor unit.
                            Dim shp = _ts.SdoPage.Shapes.Where(Function(s) TryCast(s.Tag, IndoorUnit) Is iu AndAlso
                                                  s.LayerKey = targetLayer AndAlso
                                                        TypeOf s Is SdoTextShape)
                            If shp.Any = False Then
                                ' The ellipsis limit is 24 characters, or 18 when the TCC adapter
                                ' shifted the text.
                                Dim sc As Integer = 24
                                'Belnedex7以降 イージーコンフィグ文字が入った場合に室内機の幅だけでは足りないため幅を広げる
                                If flg = True Then
                                    sc = sc - 6
                                End If
                                Dim roomName = iu.RoomName

                                ' The "[換]" prefix is added before SetEllipsis, so it counts
                                ' toward the 18 or 24 limit.
                                If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
                                    If _ts.isR32VRF = True AndAlso iu.Room.Ventilation = True Then
                                        roomName = "[換]" & roomName
                                    End If
                                End If
                                Dim rntext = drawWiringText(pt.X, pt.Y, TextTools.SetEllipsis(roomName, sc, False), targetLayer, Color.Red)

                                rntext.MoveLocked = True
                                ' The fill is copied from the model text, so both texts look the
                                ' same.
                                rntext.FillDraw = modelNo.FillDraw
                                rntext.FillColor = modelNo.FillColor
                                ' The text is tagged with the room-name comment, not with the
                                ' indoor unit.
                                rntext.Tag = modelRn
                                rntext.Refresh()
                                shapes.Add(rntext)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' The list is empty when no comment matched shape.Tag.
        Return shapes
    End Function

#End Region

    ''' <summary>
    ''' i2LC用リーク検出器(Outdoor)表示
    ''' </summary>
    ''' <param name="targetLayer"></param>
    ''' <remarks></remarks>
    Private Sub drawLeakDetector_Outdoor(ByVal targetLayer As Integer)
        ' Only the first outdoor unit is checked, and only one with a shape and a leak detector
        ' gets an icon.
        If _ts.OutdoorUnits.Any = True Then
            Dim ou = _ts.OutdoorUnits.First
            If ou.Shape IsNot Nothing Then
                If ou.HasLeakDetector = True Then
                    Dim pt As New SdoPoint()
                    ' The icon is anchored 20 units before the unit's X1 edge and 10 units from
                    ' its Y2 edge, with a left-bottom pin.
                    pt.X = ou.Shape.RectRegion.X1 - 20
                    pt.Y = ou.Shape.RectRegion.Y2 - 10
                    Dim img = _ts.Document.ImageManager.GetImage("leakdetector")
                    Dim iuAcc = _ts.SdoPage.Shapes.AddImage(pt, img, targetLayer)
                    iuAcc.PinType = SdoShapePinTypes.LeftBottom

                    ' The longer side is scaled to 20 units and the ratio is kept; for example, a
                    ' 40×20 image becomes 20×10, and a 20×40 image becomes 10×20.
                    If img.Width > img.Height Then
                        iuAcc.Width = 20
                        iuAcc.Height = 20 * (CDbl(img.Height) / CDbl(img.Width))
                    Else
                        iuAcc.Height = 20
                        iuAcc.Width = 20 * (CDbl(img.Width) / CDbl(img.Height))
                    End If
                    ' The icon's Tag records the owning outdoor unit and the icon type, so the
                    ' image can be traced back to its unit.
                    Dim iuAccI As New IuAccIcon
                    iuAccI.OwnerOU = ou
                    iuAccI.Type = IuAccType.Iu_LeacDetectorr
                    iuAcc.Tag = iuAccI
                    iuAcc.Refresh()

                    ' 配管を描画する
                    Dim linesTemp As New List(Of List(Of Point))
                    Dim linesTemp2 As New List(Of List(Of Point))

                    Dim routing As New List(Of Point)
                    Dim R1Pos As New List(Of Point)

                    ' The wire is one horizontal 20-unit segment starting at the icon's anchor
                    ' point.
                    routing.Add(pt.ToPoint)
                    routing.Add(New SdoPoint(pt.X + 20, pt.Y).ToPoint)
                    linesTemp.Add(routing)

                    ' The Integer layer is converted to ReservedLayerKeys, which drawingWiring
                    ' expects.
                    Dim R As ReservedLayerKeys = targetLayer
                    drawingWiring(R, linesTemp, Color.Red, Nothing, InstDiagramViewOption.none, Nothing, False)

                    ' The line mark sits 7 units along the wire. It goes into linesTemp2, which is
                    ' drawn by a second drawingWiring call in the same colour.
                    Me.createLineMark(New SdoPoint(routing.First.X + 7, routing.First.Y).ToPoint, linesTemp2, LineMarkType.Horizontal)
                    drawingWiring(R, linesTemp2, Color.Red, Nothing, InstDiagramViewOption.none, Nothing, False)

                    ' The AB label is created at (+10,+5) from the wire start with a LeftTop pin,
                    ' and its pin is switched to CenterMiddle before the refresh.
                    Dim abtext = drawWiringText(routing.First.X + 10, routing.First.Y + 5, ABStr, targetLayer, Color.Red, SdoShapePinTypes.LeftTop, False)
                    abtext.PinType = SdoShapePinTypes.CenterMiddle
                    abtext.Refresh()


                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' リモコンの図形を描く
    ''' </summary>
    ''' <param name="inUnitShapes">室内機図形</param>
    ''' <param name="targetLayer">リモコンの所属レイヤー</param>
    ''' <param name="linesTemp">配管情報格納リスト</param>
    ''' <remarks></remarks>
    Private Sub drawRemoteControls(ByVal inUnitShapes As List(Of SdoShape), ByVal targetLayer As ReservedLayerKeys, ByRef linesTemp As List(Of List(Of Point)))
        Dim routing As List(Of Point)

        ' Each indoor shape gets a fresh linesTemp2, and its segments are drawn at the end of the
        ' same loop pass.
        For Each shape In inUnitShapes

            Dim linesTemp2 As New List(Of List(Of Point))

            'リモコン
            Dim wiringTarget = AutoWiringTargetFactory.Create(shape.Tag)
            ' This one tag object is shared by the controller image, the AB text, the model text
            ' and the wiring of this indoor shape.
            Dim acTag = New RmcTagItem(shape.Tag)
            Dim remoteControls As List(Of FixedRemoteController) = New List(Of FixedRemoteController)

            ' A follower gets [Nothing, controller] only when it has exactly one controller;
            ' otherwise the list stays empty and nothing is drawn. The Nothing slot only moves the
            ' X position.
            If wiringTarget.GroupControl = GroupControlStats.Follwer Then
                If wiringTarget.remoteControllers.count = 1 Then
                    remoteControls.Add(Nothing)
                    remoteControls.Add(wiringTarget.remoteControllers(0))
                End If
            Else
                remoteControls = wiringTarget.RemoteControllers
            End If

            If remoteControls IsNot Nothing Then
                ' When HideFollower is set, the entry at index 1 is skipped in the loop below.
                Dim isShowHideFolloiwer = False
                If shape.Tag IsNot Nothing AndAlso TypeOf shape.Tag Is IndoorUnit Then
                    isShowHideFolloiwer = CType(shape.Tag, IndoorUnit).HideFollower
                End If
                ' リモコンが複数あった場合は管を集合する目的で、間隔を狭めに　VRFは間隔増やす
                Dim isMultiRemoteControl As Boolean = False
                If remoteControls.Count > 1 Then
                    isMultiRemoteControl = True
                End If
                'リモコンが存在している場合 管を描画する
                If remoteControls.Count > 0 Then

                    Dim pt1 As SdoPoint
                    ' The start point is set here. For VRF it is the pin, 15 units left when there
                    ' are several controllers, and 10 down in Y; otherwise it is the pin, 10 units
                    ' left. For example, pin (100,50) with two VRF controllers gives (85,60).
                    If IsVRF Then
                        pt1 = shape.Pin
                        If remoteControls.Count > 1 Then
                            pt1.X -= 15
                        End If
                        pt1.Y += 10
                    Else
                        pt1 = shape.Pin
                        pt1.X -= 10
                    End If
                    For index = 0 To remoteControls.Count - 1

                        ' A follower's empty slot moves the start 15 units right and draws
                        ' nothing.
                        If wiringTarget.GroupControl = GroupControlStats.Follwer AndAlso index = 0 Then
                            pt1.X += 15
                        ElseIf isShowHideFolloiwer AndAlso index = 1 Then
                            ' Continue For also skips the X advance at the end of the loop body,
                            ' so the next controller takes the same X.
                            Continue For
                        Else


                            Dim remoteControl = remoteControls(index)
                            If IsVRF Then
                                ' The wire's upper point is 40 units (VRF) or _remoteControlSize
                                ' units from the pin, and the image anchor pt2 is another
                                ' _remoteControlSize beyond that.
                                pt1.Y = shape.Pin.Y - 40
                            Else
                                pt1.Y = shape.Pin.Y - _remoteControlSize
                            End If

                            Dim pt2 As SdoPoint = pt1
                            pt2.Y -= _remoteControlSize

                            Dim WirelessSender As FixedRemoteController = Nothing
                            Dim remoteModelName = remoteControl.ImageName

                            ' For ExceptKey 3, an indoor unit with a WirelessSender shows the
                            ' sender's image instead of the controller's.
                            If remoteControl.ExceptKey = 3 Then 'WirelessLanAdapter

                                Dim iu = TryCast(shape.Tag, IndoorUnit)
                                If Not iu Is Nothing AndAlso Not iu.WirelessSender Is Nothing Then
                                    WirelessSender = iu.WirelessSender
                                    remoteModelName = iu.WirelessSender.ImageName
                                End If

                            End If

                            Dim rmcImage = _ts.Document.ImageManager.GetImage(remoteModelName)
                            ' When the image is missing, the whole controller is skipped,
                            ' including its text, wiring and the X advance.
                            If Not rmcImage Is Nothing Then
                                'リモコンの図形追加
                                'リモコンの位置設定
                                Dim remoteControlShape = _ts.SdoPage.Shapes.AddImage(pt2, rmcImage, CInt(targetLayer))
                                ' The longer side is scaled to _remoteControlSize and the image's
                                ' aspect ratio is kept, as with the leak-detector icon.
                                If rmcImage.Width > rmcImage.Height Then
                                    remoteControlShape.Width = _remoteControlSize
                                    remoteControlShape.Height = _remoteControlSize * (CDbl(rmcImage.Height) / CDbl(rmcImage.Width))
                                Else
                                    remoteControlShape.Height = _remoteControlSize
                                    remoteControlShape.Width = _remoteControlSize * (CDbl(rmcImage.Width) / CDbl(rmcImage.Height))
                                End If
                                remoteControlShape.PinType = SdoShapePinTypes.CenterTop
                                remoteControlShape.MoveLocked = True
                                remoteControlShape.Tag = acTag
                                remoteControlShape.Refresh()

                                Dim isRemoteWireless = remoteControl.IsWireless
                                ' An ExceptKey 3 controller without a wireless sender is drawn as
                                ' wired.
                                If isRemoteWireless AndAlso remoteControl.ExceptKey = 3 AndAlso WirelessSender Is Nothing Then
                                    isRemoteWireless = False
                                End If


                                If isRemoteWireless = True Then

                                    ' The wireless symbol is three horizontal strokes 2 units
                                    ' apart, starting 5 units past the image's half height. The
                                    ' strokes have half-widths of 2, 4 and 6 units, so they are 4,
                                    ' 8 and 12 units long.
                                    pt1.Y = pt2.Y + remoteControlShape.Height / 2 + 5

                                    For i As Integer = 1 To 3
                                        pt2 = pt1
                                        routing = New List(Of Point)
                                        routing.Add((pt1.ToPoint - New Point(i * 2, 0)))
                                        routing.Add((pt2.ToPoint + New Point(i * 2, 0)))
                                        linesTemp2.Add(routing)
                                        pt1.Y = pt1.Y + 2
                                    Next


                                Else

                                    'リモコンと室内機を繋ぐ配線の描画
                                    Dim lead As SdoTextShape = Nothing
                                    If IsVRF Then
                                        pt1.Y = shape.Pin.Y
                                        Dim keepX = pt1.X
                                        ' The \ operator rounds the width to a whole number and
                                        ' then divides; for example, a width of 30 gives 10.
                                        Dim allowWidth As Double = remoteControlShape.Width \ 3
                                        'リモコンが複数ある場合
                                        If remoteControls.Count > 1 Then
                                            ' With several controllers and a real first entry,
                                            ' index 0 moves right by a third of the width and
                                            ' later indices move left. A follower list starts with
                                            ' Nothing, so it gets no offset.
                                            If remoteControls(0) IsNot Nothing Then
                                                pt1.X += If(index <> 0, allowWidth * -1, allowWidth)
                                            End If
                                        End If
                                        pt2.X = pt1.X

                                        'ＡＢ
                                        Dim ptY As Double = remoteControlShape.Pin.Y + (remoteControlShape.RectRegion.Height \ 2) + 12
                                        createLineMark(New Point(CInt(pt1.X), CInt(ptY)), linesTemp2, LineMarkType.Vertical)

                                        ' The AB text is 12 units right of the wire for later
                                        ' controllers and 13 units left for the first one, so the
                                        ' labels of adjacent wires face away from each other.
                                        Dim ptx As Double = If(index <> 0, 12, -13)
                                        allowWidth = ptx

                                        lead = drawWiringText(CInt(pt1.X + allowWidth), CInt(ptY), ABStr, targetLayer, Color.Red, SdoShapePinTypes.LeftTop, False)

                                        'ベースライン
                                        routing = New List(Of Point)
                                        ' The baseline runs from the unit's pin level to the image
                                        ' anchor at the same X.
                                        routing.Add(pt1.ToPoint)
                                        routing.Add(pt2.ToPoint)
                                        linesTemp2.Add(routing)

                                        'このままだと下記のfor文の動作が変わるのでもとに戻す
                                        pt1.X = keepX
                                        pt2.X = pt1.X
                                    Else
                                        ' For non-VRF, the wire starts 10 units further along Y.
                                        ' The line mark sits 10 units back from that start, and
                                        ' the AB text is placed 10 units left of it.
                                        pt1.Y += 10
                                        routing = New List(Of Point)
                                        routing.Add(pt1.ToPoint)
                                        routing.Add(pt2.ToPoint)
                                        linesTemp2.Add(routing)

                                        createLineMark(pt1.ToPoint + New Point(0, -10), linesTemp2, LineMarkType.Vertical)
                                        'ＡＢ
                                        lead = drawWiringText(CInt(pt1.X - 10), CInt(pt1.Y - 15), ABStr, targetLayer, Color.Red, SdoShapePinTypes.LeftTop, False)

                                    End If
                                    If Not lead Is Nothing Then
                                        lead.Tag = acTag
                                    End If
                                End If

                                ' Text is inset 8 units, or 15 units when the image reached full
                                ' width.
                                Dim stringSizeHalf = 8
                                If remoteControlShape.Width >= _remoteControlSize Then
                                    stringSizeHalf += 7
                                End If

                                Dim remoteModelNumber = remoteControl.ModelNumber
                                Dim showWirelessSender As Boolean = False
                                ' The wireless sender's model number is added on a new line with
                                ' "+ ", and the text is then drawn as two lines.
                                If remoteControl.ExceptKey = 3 Then
                                    Dim iu = TryCast(shape.Tag, IndoorUnit)
                                    If Not iu Is Nothing AndAlso Not iu.WirelessSender Is Nothing Then
                                        remoteModelNumber = remoteModelNumber & vbCrLf & "+ " & iu.WirelessSender.ModelNumber
                                        showWirelessSender = True
                                    End If
                                End If
                                'Belnedex9
                                If index = 0 AndAlso remoteControl.ScheduleTimerSupport = True Then
                                    Dim iu = TryCast(shape.Tag, IndoorUnit)
                                    If Not iu Is Nothing AndAlso Not iu.ScheduleTimer Is Nothing Then
                                        remoteModelNumber = remoteModelNumber & vbCrLf & "+ " & iu.ScheduleTimer.ModelNumber
                                        showWirelessSender = True
                                    End If
                                End If

                                Dim modelText As SdoTextShape = Nothing
                                ' The first of several controllers has its text on the left with a
                                ' LeftBottom pin, 10 units from the image pin plus 7 more for two
                                ' lines. Others have their text on the right with a RightBottom
                                ' pin.
                                If isMultiRemoteControl AndAlso index = 0 Then
                                    Dim y As Double = remoteControlShape.Pin.Y + 10
                                    If showWirelessSender = True Then
                                        y = y + 7
                                    End If
                                    modelText = drawWiringText(CInt(pt2.X - remoteControlShape.Width + stringSizeHalf), CInt(y), remoteModelNumber, targetLayer, Color.Black, SdoShapePinTypes.LeftBottom, showWirelessSender)
                                Else
                                    Dim y As Double = remoteControlShape.Pin.Y
                                    If showWirelessSender = True Then
                                        y = y - 7
                                    End If

                                    ' The inset is limited to half the image width, so narrow
                                    ' images keep the text near their right edge.
                                    If remoteControlShape.Width / 2 < stringSizeHalf Then
                                        stringSizeHalf = CInt(remoteControlShape.Width / 2)
                                    End If
                                    'Ｒ１→集合位置
                                    modelText = drawWiringText(CInt(pt2.X + remoteControlShape.Width - stringSizeHalf), CInt(y), remoteModelNumber, targetLayer, Color.Black, SdoShapePinTypes.RightBottom, False)
                                End If

                                If Not modelText Is Nothing Then
                                    modelText.Tag = InstDiagramViewOption.RemoteController
                                    modelText.Tag = acTag
                                End If

                                ' Each drawn controller moves the next one _remoteControlSize
                                ' units along X.
                                pt1.X = pt1.X + _remoteControlSize

                            End If

                        End If
                    Next

                End If
            End If
            'i2LCの場合、TCCアダプターも合わせて描画
            If GetObjectType(shape.Tag) = ObjectTypeKeys.室内機 Then
                Dim iu = CType(shape.Tag, IndoorUnit)
                If iu.ViewTCCAdapter Then
                    Dim rAImg As Image = Nothing
                    If _ts.IsLC Then
                        rAImg = _ts.Document.ImageManager.GetImage("tcb-pcnt30tle2")
                    ElseIf _ts.IsRAC Then
                    End If
                    If Not rAImg Is Nothing Then
                        Dim pt As New SdoPoint
                        pt = shape.Pin
                        ' The adapter goes 40 units right or left of the pin, or 8 units beyond
                        ' the unit's Y2 or Y1 edge.
                        Select Case iu.TCCPosition
                            Case TCC_Positions.Right
                                pt.X += 40
                            Case TCC_Positions.Left
                                pt.X -= 40
                            Case TCC_Positions.Top
                                pt.Y = shape.RectRegion.Y2 + 8
                            Case TCC_Positions.Bottom
                                pt.Y = shape.RectRegion.Y1 - 8
                        End Select
                        ' i2RAC
                        If _ts.IsRAC Then
                            pt.X -= 5
                        End If
                        Dim tccai = _ts.SdoPage.Shapes.AddImage(pt, rAImg, CInt(targetLayer))
                        'i2LC
                        If _ts.IsLC Then
                            ' Under LC the width is _remoteControlSize; the height is always 20.
                            tccai.Width = _remoteControlSize
                            ' i2RAC
                        ElseIf _ts.IsRAC Then
                            tccai.Width = 20
                        End If
                        tccai.Height = 20
                        tccai.PinType = SdoShapePinTypes.CenterTop
                        tccai.MoveLocked = True
                        tccai.Tag = InstDiagramViewOption.RemoteController
                        tccai.Refresh()
                        shape.ZOrder(0)
                    End If

                End If
            End If

            ' Leak-detector options for indoor units add their segments to linesTemp2, so they are
            ' drawn with this unit's wiring.
            Dim iuoptShape = TryCast(shape.Tag, IndoorUnit)
            If iuoptShape IsNot Nothing Then
                Me.drawOptLeakDetectors(shape, targetLayer, iuoptShape.HasLeakDetectorInterface, iuoptShape.HasLeakDetector, iuoptShape.HasBatteryKit, linesTemp2)
            End If


            ' 配管を描画する
            Me.drawingWiring(decorationLayer, linesTemp2, Color.Red, Nothing, InstDiagramViewOption.none, acTag, False)
        Next

    End Sub
#End Region


End Class
