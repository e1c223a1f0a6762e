' Draws leak-detector, battery-kit and remote-controller annotations beside unit symbols on an
' SdoPage. Each routine branches on ViewWiring. With wiring shown, a box holds the symbol, and an
' AB-layer polyline with a two-wire mark and the ABStr label joins the box to the unit. Without
' wiring, a leak detector gets only a grouped circled "L". AddRemote draws nothing unless
' ViewWiring is set, and it leaves _firstRmcTextLF and _abExistFlag set on the instance. Positions
' come from the given pin point and unit sizes, and for remotes from DrawingUnit's UnitWidth and
' DrawingScale.
Imports Belnedex.DrawingObjects
Imports MELRERO.Common.ST1502.Msys.Common
Imports Tc.Common.TC8414.Msys.Common
Imports VALVIRIO.SystemDrawing.Model.DrawingUnit

Partial Public Class CadDataExportPage


    ''' <summary>
    ''' 漏洩検知器を追加する
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="pt"></param>
    ''' <param name="layerKey"></param>
    ''' <param name="ou"></param>
    Private Sub AddLeakDetectorWithOutDoorUnits(page As SdoPage, pt As SdoPoint, layerKey As String, ou As OutdoorUnit, ouWidth As Double, ouHeight As Double, Optional ouShape As SdoShape = Nothing)
        ' retShape and retText are reused for each piece drawn; sdoList is used only to group the
        ' circle and letter in the plain layout.
        Dim retShape As SdoShape = Nothing
        Dim retText As SdoTextShape = Nothing
        Dim sdoList As New SdoShapeList
        If Me.ViewWiring Then
            If ou.HasLeakDetector Then '屋外は漏洩検知器のついている屋内をカウント
                Dim rect As SdoShape = Nothing
                Dim rectSize As New SdoSize(38, 38)
                ' The box's centre sits left of the unit's left edge. Example: pt (500,300),
                ' ouWidth 100, ouHeight 80 gives X = 500-50-38-20 = 392 and Y = 300+40-19-10 =
                ' 311.
                Dim recPoint As SdoPoint = New SdoPoint(pt.X - ouWidth * 0.5 - rectSize.Width - 20, pt.Y + ouHeight * 0.5 - rectSize.Height * 0.5 - 10)
                Dim ablayer As String = CadDataExportPage.AbLineLayerName
                ' The rectangle is built at the origin and then moved by Pin with a CenterMiddle
                ' pin type, so its centre lands on recPoint, where the circle and "L" are also
                ' centred.
                rect = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(rectSize.Width, rectSize.Height))
                InitializeShape(rect, layerKey)
                rect.PinType = SdoShapePinTypes.CenterMiddle
                rect.Pin = recPoint
                rect.Refresh()
                ' The radius-7 circle goes on the indoor-unit text layer, while the letter goes on
                ' layerKey.
                retShape = page.Shapes.AddCircle(recPoint, 7, page.Layers.ItemOfText(CadDataExportPage.IndoorUnitTextLayerName).Key)
                retText = DirectCast(AddText(page, "L", layerKey, recPoint, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                retText.Refresh()

                Dim retPoly As SdoPolylineShape
                retPoly = page.Shapes.AddPolyline(-1)
                Dim pts As New List(Of SdoPoint)
                ' The line runs at recPoint.Y from the unit's left edge to the box's right edge
                ' (450 to 411 in the example above). ProcessPointList receives the unit shape, the
                ' box and the list before the vertices are copied into the polyline.
                pts.Add(New SdoPoint(pt.X - ouWidth * 0.5, recPoint.Y))
                pts.Add(New SdoPoint((recPoint.X + rectSize.Width * 0.5), recPoint.Y))
                ProcessPointList(ouShape, rect, pts)
                retPoly.Vertexes.AddRange(pts)
                InitializeShape(retPoly, ablayer)
                retPoly.Refresh()

                Dim ret As WireTypeKeys
                ret = WireTypeKeys.二本
                ' The mark sits at the horizontal middle of the line's bounding box, on the box
                ' centre's Y; the AB label uses the same X, offset 15 in Y.
                AddMarkForPowerSupplyWiring(page, New SdoPoint(retPoly.WorkDatas.GetRectRegion().Center.X, rect.WorkDatas.GetRectRegion().Center.Y), ret, ablayer, False, 1.0)
                retText = DirectCast(AddText(page, Me.ABStr, ablayer, New SdoPoint(retPoly.WorkDatas.GetRectRegion().Center.X, rect.WorkDatas.GetRectRegion().Center.Y + 15), SdoShapePinTypes.CenterMiddle, 1.0), SdoTextShape)
                retText.Refresh()
            End If
        Else
            If ou.HasLeakDetector Then '屋外は漏洩検知器のついている屋内をカウント
                ' Plain layout: there is no box or line, only a circle 25 left of the unit's left
                ' edge. With the example numbers this is (425, 330).
                Dim recPoint As SdoPoint = New SdoPoint(pt.X - ouWidth * 0.5 - 25, pt.Y + ouHeight * 0.5 - 10)
                ' 「L」丸
                retShape = page.Shapes.AddCircle(recPoint, 7, page.Layers.ItemOfText(CadDataExportPage.IndoorUnitTextLayerName).Key)
                retText = DirectCast(AddText(page, "L", layerKey, recPoint, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                retText.Refresh()
                ' Clearing first keeps the group to just this letter and circle, which are then
                ' grouped on the text layer.
                sdoList.Clear()
                sdoList.Add(retText)
                sdoList.Add(retShape)
                Dim x As SdoShape = page.Shapes.AddGroup(sdoList, page.Layers.ItemOfText(CadDataExportPage.IndoorUnitTextLayerName).Key)
                x.Refresh()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Draws the leak-detector marker for a leak-detector interface and, independently of
    ''' ViewWiring, a "B" marker when it has a battery kit.
    ''' </summary>
    Private Sub AddLeakDetectorWithLdIFs(page As SdoPage, pt As SdoPoint, layerKey As String, ldif As LeakDetectorIF, iuWidth As Double, iuHeight As Double, Optional iuShape As SdoShape = Nothing)
        Dim retShape As SdoShape = Nothing
        Dim retText As SdoTextShape = Nothing
        Dim sdoList As New SdoShapeList
        ' Slot index for the plain circled markers: each one drawn moves the next 20 to the right.
        Dim ldCount As Integer = 0
        If Me.ViewWiring Then
            If ldif.HasLeakDetector Then
                Dim rect As SdoShape = Nothing
                Dim rectSize As New SdoSize(30, 26)
                ' The box is placed at a fixed offset from pt, whatever the values of iuWidth and
                ' iuHeight.
                Dim recPoint As SdoPoint = New SdoPoint(pt.X - 115, pt.Y - 98)
                Dim ablayer As String = CadDataExportPage.AbLineLayerName
                rect = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(rectSize.Width, rectSize.Height))
                InitializeShape(rect, layerKey)
                rect.PinType = SdoShapePinTypes.CenterMiddle
                rect.Pin = recPoint
                rect.Refresh()
                retShape = page.Shapes.AddCircle(recPoint, 7, page.Layers.ItemOfText(CadDataExportPage.IndoorUnitTextLayerName).Key)
                retText = DirectCast(AddText(page, "L", layerKey, recPoint, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                retText.Refresh()

                Dim retPoly As SdoPolylineShape
                retPoly = page.Shapes.AddPolyline(-1)

                Dim pts As New List(Of SdoPoint)
                Dim yAdj As Integer = 0
                ' CInt rounds to an integer. Example: pt (400,200), iuHeight 60 gives yAdj = 155
                ' and recPoint (285,102).
                yAdj = CInt(pt.Y - iuHeight * 0.5 - 15)

                ' The four vertices run from the unit's edge at Y 170, down to 155, along to the
                ' box, then to its edge: (426,170), (396,155), (305,155), (285,115).
                pts.Add(New SdoPoint(pt.X + 26, pt.Y - iuHeight * 0.5))
                pts.Add(New SdoPoint(pt.X - 4, yAdj))
                pts.Add(New SdoPoint(recPoint.X + 20, yAdj))
                pts.Add(New SdoPoint(recPoint.X, recPoint.Y + rectSize.Height * 0.5))
                ProcessPointList(iuShape, rect, pts)
                retPoly.Vertexes.AddRange(pts)
                InitializeShape(retPoly, ablayer)
                retPoly.Refresh()

                Dim ret As WireTypeKeys
                ret = WireTypeKeys.二本
                ' The mark sits on the horizontal leg at yAdj, and the AB label 13 below it in Y.
                AddMarkForPowerSupplyWiring(page, New SdoPoint(retPoly.WorkDatas.GetRectRegion().Center.X, yAdj), ret, ablayer, False, 1.0)
                retText = DirectCast(AddText(page, Me.ABStr, ablayer, New SdoPoint(retPoly.WorkDatas.GetRectRegion().Center.X, yAdj - 13), SdoShapePinTypes.CenterMiddle, 1.0), SdoTextShape)
                retText.Refresh()
            End If
        Else
            If ldif.HasLeakDetector Then
                ' Example: pt.X 400 and iuWidth 90 put slot 0 at X 370 and slot 1 at X 390.
                Dim recPoint As SdoPoint = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + ldCount * 20, pt.Y + iuHeight * 0.5 + 10)
                ' 「L」丸
                retShape = page.Shapes.AddCircle(recPoint, 7, page.Layers.ItemOfText(CadDataExportPage.IndoorUnitTextLayerName).Key)
                retText = DirectCast(AddText(page, "L", layerKey, recPoint, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                retText.Refresh()
                sdoList.Clear()
                sdoList.Add(retText)
                sdoList.Add(retShape)
                Dim x As SdoShape = page.Shapes.AddGroup(sdoList, page.Layers.ItemOfText(CadDataExportPage.IndoorUnitTextLayerName).Key)
                x.Refresh()
                ldCount = ldCount + 1
            End If
        End If
        ' In the wiring layout the L branch never advances ldCount, so "B" takes slot 0; in the
        ' plain layout it follows "L" in slot 1.
        If ldif.HasBatteryKit Then  '修理漏れのため追加 2016/05/16
            Dim recPoint As SdoPoint = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + ldCount * 20, pt.Y + iuHeight * 0.5 + 10)
            ' 「B」丸
            retShape = page.Shapes.AddCircle(recPoint, 7, page.Layers.ItemOfText(CadDataExportPage.IndoorUnitTextLayerName).Key)
            retText = DirectCast(AddText(page, "B", layerKey, recPoint, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
            retText.Refresh()
            sdoList.Clear()
            sdoList.Add(retText)
            sdoList.Add(retShape)
            Dim x As SdoShape = page.Shapes.AddGroup(sdoList, page.Layers.ItemOfText(CadDataExportPage.IndoorUnitTextLayerName).Key)
            x.Refresh()
            ldCount = ldCount + 1
        End If
    End Sub
    ''' <summary>
    ''' For each remote, draws a model-number label and a box below the unit. It then either draws a
    ''' stepped three-line wireless symbol or an AB-layer wire from the unit with its mark and
    ''' label.
    ''' </summary>
    Private Sub AddRemote(unitShape As SdoShape, remoteList As List(Of FixedRemoteController),
                          Optional wireless As FixedRemoteController = Nothing, Optional scheduleTimer As FixedCentralController = Nothing)
        Dim remoteCount As Integer = 0  'リモコンの番号
        If Me.ViewWiring Then
            Dim page As SdoPage = unitShape.OwnerCollection.Page
            For Each rc As FixedRemoteController In remoteList
                Dim s As String = rc.ModelNumber
                ' textHeight is measured while the text holds only the model number, so the
                ' placement below uses a one-line height even after extra lines are appended.
                Dim shape As SdoTextShape = page.Shapes.AddText(0, 0, s)
                InitializeShape(shape, CadDataExportPage.UnitLayerName)
                shape.PinType = SdoShapePinTypes.CenterMiddle
                shape.TextFontName = _textFontName
                shape.TextFontHeight = 10.0F
                shape.Refresh()
                Dim textHeight As Double = shape.Height

                ' The wireless model is appended only under the master remote, and only when a
                ' wireless controller is passed.
                If (rc.ExceptKey = ExceptKeyTypes.Master) AndAlso (wireless IsNot Nothing) Then
                    s = s + vbLf + "+" + wireless.ModelNumber
                    shape.Text = s
                    shape.Refresh()
                End If
                If rc.ScheduleTimerSupport AndAlso (scheduleTimer IsNot Nothing) Then
                    s = s + vbLf + "+" + scheduleTimer.ModelNumber
                    shape.Text = s
                    shape.Refresh()

                End If
                Dim rect As SdoShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(_remoteSize.Width, _remoteSize.Height))
                InitializeShape(rect, CadDataExportPage.UnitLayerName)

                ' Example at scale 1: the box pin is 45 right of the unit pin and 70 beyond its
                ' half height; the label sits textHeight+5 from the box pin.
                If remoteList.Count = 1 Then    '単独位置を計算
                    rect.Pin = New SdoPoint(unitShape.Pin.X + UnitWidth * 0.5 * DrawingScale,
                                            unitShape.Pin.Y - unitShape.Height * 0.5 - 35 * DrawingScale - 20 * DrawingScale - 15)
                    rect.Refresh()
                    Dim shapex As Double = rect.Pin.X + rect.Width * 0.5
                    Dim shapey As Double = rect.Pin.Y - textHeight - 5
                    shape.Pin = New SdoPoint(shapex, shapey)
                    shape.PinType = SdoShapePinTypes.CenterBottom
                    shape.TextHAligin = SdoTextHAlignTypes.左揃え
                    _firstRmcTextLF = False
                ElseIf remoteList.Count = 2 Then    '２台置きの場合のx位置を計算
                    If remoteCount = 0 Then
                        rect.Pin = New SdoPoint(unitShape.Pin.X - 60 * DrawingScale,
                                            unitShape.Pin.Y - unitShape.Height * 0.5 - 35 * DrawingScale - 20 * DrawingScale - 15)
                        rect.Refresh()

                        ' IIf returns Object, which is converted to Integer; when a wireless
                        ' controller exists the value shifts the label's X, not its Y, by 20.
                        Dim yOffset As Integer = IIf(wireless IsNot Nothing, 20, 0)
                        Dim shapex As Double = rect.Pin.X + rect.Width * 0.5 + yOffset
                        Dim shapey As Double = rect.Pin.Y - textHeight - 5
                        shape.Pin = New SdoPoint(shapex, shapey)
                        shape.PinType = SdoShapePinTypes.CenterBottom

                        shape.TextHAligin = SdoTextHAlignTypes.左揃え

                        ' Records whether the first label of a pair spans several lines; a single
                        ' remote and the second of a pair set it to False.
                        If s.Contains(vbLf) Then
                            _firstRmcTextLF = True
                        Else
                            _firstRmcTextLF = False
                        End If
                    Else
                        ' The second of two remotes takes the single-remote box position; its
                        ' label is left-anchored 22 beyond the box's left half.
                        rect.Pin = New SdoPoint(unitShape.Pin.X + UnitWidth * 0.5 * DrawingScale,
                            unitShape.Pin.Y - unitShape.Height * 0.5 - 35 * DrawingScale - 20 * DrawingScale - 15)
                        rect.Refresh()

                        Dim shapex As Double = rect.Pin.X - rect.Width * 0.5 - 22
                        Dim shapey As Double = rect.Pin.Y - textHeight - 5
                        shape.Pin = New SdoPoint(shapex, shapey)
                        shape.PinType = SdoShapePinTypes.LeftBottom

                        shape.TextHAligin = SdoTextHAlignTypes.左揃え

                        _firstRmcTextLF = False
                    End If

                End If

                shape.Refresh()

                ' A wireless non-master always gets the wireless symbol; a wireless master gets it
                ' only if a wireless controller was passed. Every other remote is wired.
                Dim flag As Boolean = False
                If rc.IsWireless Then
                    If rc.ExceptKey = ExceptKeyTypes.Master Then
                        flag = (wireless IsNot Nothing)
                    Else
                        flag = True
                    End If
                End If

                If flag Then
                    ' Each line is 5 wider on both sides and 5 further in Y. Example: box X1 100,
                    ' X2 140, Y2 200 gives 100-140 at 210, 95-145 at 215 and 90-150 at 220.
                    Dim pt1 As New SdoPoint(rect.GetRegion.GetRectRegion.X1, rect.GetRegion.GetRectRegion.Y2 + 10)
                    Dim pt2 As New SdoPoint(rect.GetRegion.GetRectRegion.X2, rect.GetRegion.GetRectRegion.Y2 + 10)
                    InitializeShape(page.Shapes.AddLine(pt1, pt2), CadDataExportPage.UnitLayerName)
                    pt1.Offset(-5, 5)
                    pt2.Offset(5, 5)
                    InitializeShape(page.Shapes.AddLine(pt1, pt2), CadDataExportPage.UnitLayerName)
                    pt1.Offset(-5, 5)
                    pt2.Offset(5, 5)
                    InitializeShape(page.Shapes.AddLine(pt1, pt2), CadDataExportPage.UnitLayerName)
                Else
                    Dim ablayer As String = CadDataExportPage.AbLineLayerName
                    Dim retPoly As SdoPolylineShape
                    Dim retText As SdoTextShape
                    retPoly = page.Shapes.AddPolyline(-1)
                    InitializeShape(retPoly, ablayer)
                    With retPoly.Vertexes
                        ' ユニット座標
                        .Add(New SdoPoint(unitShape.Pin.X + UnitWidth * 0.5 * DrawingScale, unitShape.Pin.Y - unitShape.Height * 0.5))
                        If remoteList.Count = 2 AndAlso remoteCount = 0 Then
                            ' The first of a pair gets a bend at X-60; at scale 1 its Y is the
                            ' unit's edge minus 20.
                            .Add(New SdoPoint(unitShape.Pin.X - 60 * DrawingScale, unitShape.Pin.Y - unitShape.Height * 0.5 - 20 * DrawingScale - 50 * DrawingScale + 20 * DrawingScale + 30))
                        End If
                        ' リモコン座標
                        .Add(New SdoPoint(rect.Pin.X, rect.Pin.Y + rect.Height * 0.5))
                    End With
                    retPoly.Refresh()
                    ' シンボル「⊥」表示
                    AddMarkForPowerSupplyWiring(retPoly, WireTypeKeys.二本, ablayer)
                    ' 「AB」テキスト
                    retText = AddText(page, Me.ABStr, ablayer, New SdoPoint(rect.Pin.X, rect.Pin.Y + rect.Height + 20), SdoShapePinTypes.CenterTop, 1.0)
                    ' The label is anchored CenterTop past the box, then nudged 3 left.
                    retText.Pin = New SdoPoint(retText.Pin.X - 3, retText.Pin.Y)
                    retText.Refresh()
                    ' Set once any wired remote has drawn an AB wire.
                    _abExistFlag = True
                End If

                ' Distinguishes the first and second remote of a pair in the placement and bend
                ' checks above.
                remoteCount += 1

            Next

        End If

    End Sub

End Class

''' <summary>
''' Drawing measures that AddRemote places the remote controller boxes by; the unit symbols are drawn
''' at _inDoorUnitSize (90 wide) and scale 1.
''' </summary>
Friend NotInheritable Class DrawingUnit
    ''' <summary>
    ''' Half of this, 45, is the X offset from the unit pin used for the single or second remote box
    ''' and for the wire's start.
    ''' </summary>
    Public Const UnitWidth As Double = 90
    ''' <summary>
    ''' Multiplies the fixed offsets in AddRemote; at 1.0 each term keeps its literal value, as in
    ''' the worked examples.
    ''' </summary>
    Public Const DrawingScale As Double = 1.0
End Class
