' Draws the markers that show which accessories an indoor unit has (battery kit, interface, leak
' detector and, without wiring, remote controllers) on an exported drawing page. With wiring
' shown, a FlexAir stand unit in a multi-detail system gets a row of circled letters along the
' unit's edge. Any other unit gets 26-by-26 squares to its left for the interface and the leak
' detector, joined to the unit and to each other by polylines on the AB line layer. Without
' wiring, every accessory becomes a circled letter in one row. The method reads the shared fields
' _systemItem and optLdifShapes, which must be set up before it runs.
Option Strict On

Imports Belnedex.DrawingObjects
Imports ST.Common

#If Not CSADDIN Then
Imports System.IO.Compression
#End If

Imports VALVIRIO.SystemDrawing.ViewModel.Common
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.ViewModel.IduPropertySetting.Piping.Data
Imports System.Text.RegularExpressions

Partial Public Class CadDataExportPage

    ''' <summary>
    ''' Layer key for the connecting polylines, the power-supply wiring mark and the AB label drawn
    ''' in the wired, non-FlexAir branch.
    ''' </summary>
    Public Const AbLineLayerName As String = "LAYER007"
    ''' <summary>
    ''' Looked up with ItemOfText to get the layer key for every circle and every circle-plus-text
    ''' group in this method.
    ''' </summary>
    Public Const IndoorUnitTextLayerName As String = "LAYER200"

    ''' <summary>
    ''' Only FlexAirMultiDetails is read here, so this must be assigned before the method is called.
    ''' </summary>
    Private _systemItem As TubingSystem


    ''' <summary>
    ''' Collects the interface squares per page; the list for a page is created on first use, but
    ''' the dictionary itself must already exist.
    ''' </summary>
    Private optLdifShapes As Dictionary(Of SdoPage, List(Of SdoShape))

    ''' <summary>
    ''' Draws the markers for one indoor unit centred at pt with the given size; iuShape is only
    ''' handed to ProcessPointList for the first polyline and may be Nothing.
    ''' </summary>
    Private Sub AddLeakDetectorWithInDoorUnits(page As SdoPage, pt As SdoPoint, layerKey As String, iu As IndoorUnit, iuWidth As Double, iuHeight As Double,
                                               Optional iuShape As SdoShape = Nothing)
        Dim circle As SdoShape = Nothing
        Dim text As SdoTextShape = Nothing
        Dim group As New SdoShapeList
        ' Slot counter for the circled-letter row: each drawn letter moves the next one 20 units
        ' along X.
        Dim idxLayer = 0

        If ViewWiring Then
            If _systemItem.FlexAirMultiDetails AndAlso iu.IsFlexAirStand Then
                '-------------------------------- FlexAir
                If iu.HasBatteryKit Then
                    ' Row slots start 15 units in from the unit's left edge, e.g. pt.X = 100 and
                    ' iuWidth = 60 give X = 85, then 105, then 125 for the next letters.
                    Dim p = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + idxLayer * 20, pt.Y + iuHeight * 0.5 + 10)
                    circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                    text = CType(AddText(page, "B", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                    text.Refresh()
                    group.Clear()
                    group.Add(text)
                    group.Add(circle)
                    page.Shapes.AddGroup(group, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
                    idxLayer += 1
                End If

                If iu.HasLeakDetectorInterface Then
                    Dim p = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + idxLayer * 20, pt.Y + iuHeight * 0.5 + 10)
                    circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                    text = CType(AddText(page, "I", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                    text.Refresh()
                    group.Clear()
                    group.Add(text)
                    group.Add(circle)
                    page.Shapes.AddGroup(group, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
                    idxLayer += 1
                End If

                ' AndAlso binds tighter than OrElse, so this reads HasLeakDetector OrElse
                ' (LDInclude AndAlso ViewPiping).
                If iu.HasLeakDetector OrElse iu.LDInclude AndAlso ViewPiping Then
                    Dim p = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + idxLayer * 20, pt.Y + iuHeight * 0.5 + 10)
                    circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                    text = CType(AddText(page, "L", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                    text.Refresh()
                    group.Clear()
                    group.Add(text)
                    group.Add(circle)
                    page.Shapes.AddGroup(group, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
                    idxLayer += 1
                End If
            Else
                '------------------------------------- XAir or FlexAir
                Dim qtyRc = iu.RemoteControllers.Count
                Dim abLayerKey = AbLineLayerName
                Dim listLds As New List(Of SdoShape)

                '-------------- Indoor Unit Interface
                If iu.HasLeakDetectorInterface Then
                    Dim di As SdoShape = Nothing
                    Dim size As New SdoSize(26, 26)
                    Dim p As New SdoPoint(pt.X - 115, pt.Y - 98)

                    ' The square is built at the origin and then pinned at its centre to p, so it
                    ' ends up centred on p, e.g. pt = (500, 400) gives a centre of (385, 302).
                    di = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(size.Width, size.Height), -1)
                    InitializeShape(di, layerKey)
                    di.PinType = SdoShapePinTypes.CenterMiddle
                    di.Pin = p
                    di.Refresh()
                    listLds.Add(di)

                    ' Only interface squares are recorded here; leak detector squares are not
                    ' added to this dictionary.
                    If Not optLdifShapes.ContainsKey(page) Then
                        optLdifShapes(page) = New List(Of SdoShape)
                    End If
                    optLdifShapes(page).Add(di)

                    ' This circle and its "I" sit inside the square and are not grouped, unlike
                    ' the battery mark below.
                    circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                    text = CType(AddText(page, "I", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                    text.Refresh()

                    If iu.HasBatteryKit Then
                        ' The small battery mark is placed at the square's (X1, Y2) corner, moved
                        ' by 5 and 6 units, and is read after the square was pinned at p.
                        Dim bp = New SdoPoint(di.RectRegion.X1, di.RectRegion.Y2)
                        bp.X += 5
                        bp.Y += 6
                        circle = page.Shapes.AddCircle(bp, 5, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                        text = CType(AddText(page, "B", layerKey, bp, SdoShapePinTypes.CenterMiddle, 0.5), SdoTextShape)
                        text.Refresh()
                        group.Clear()
                        group.Add(text)
                        group.Add(circle)
                        page.Shapes.AddGroup(group, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
                    End If
                End If

                '-------------- Indoor Unit Leak Detector
                If iu.HasLeakDetector Then
                    Dim ldShape As SdoShape = Nothing
                    Dim size As New SdoSize(26, 26)
                    Dim p As New SdoPoint(pt.X - 115, pt.Y - 98)

                    If iu.HasLeakDetectorInterface Then
                        ' When both squares exist, the leak detector sits 30 units further left,
                        ' e.g. X 355 next to an interface at 385, and listLds then holds the
                        ' interface first.
                        p.X -= 30
                    End If

                    ldShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(size.Width, size.Height), -1)
                    InitializeShape(ldShape, layerKey)
                    ldShape.PinType = SdoShapePinTypes.CenterMiddle
                    ldShape.Pin = p
                    ldShape.Refresh()
                    listLds.Add(ldShape)

                    circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                    text = CType(AddText(page, "L", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                    text.Refresh()

                ElseIf iu.LDInclude AndAlso ViewPiping Then
                    ' A planned but not installed detector falls back to a circled letter;
                    ' idxLayer is still 0 here, so it takes the first slot.
                    Dim p = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + idxLayer * 20, pt.Y + iuHeight * 0.5 + 10)
                    circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                    text = CType(AddText(page, "L", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                    text.Refresh()
                    group.Clear()
                    group.Add(text)
                    group.Add(circle)
                    page.Shapes.AddGroup(group, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
                    idxLayer += 1
                End If

                '-------------- Create Polyline
                If listLds.Any Then
                    ' listLds(0) is the interface square when there is one, otherwise the leak
                    ' detector square; the line always connects the unit to that first square.
                    Dim pl = page.Shapes.AddPolyline(-1)
                    Dim pos As New List(Of SdoPoint)
                    Dim inclinedY As Integer = 0

                    ' AndAlso means First is only read when exactly two controllers exist; CType
                    ' to Integer rounds to the nearest whole number, halves to even. With pin
                    ' (385, 302), height 26 and pt.X = 500, the vertices are (440, 315), (430,
                    ' 325), (395, 325), (385, 315).
                    If qtyRc = 2 AndAlso Not iu.RemoteControllers.First.IsWireless Then
                        '遠隔操作スイッチ2台の場合
                        inclinedY = CType(listLds(0).Pin.Y + listLds(0).Height * 0.5 + 10, Integer)
                        pos.Add(New SdoPoint(pt.X - 60, listLds(0).Pin.Y + listLds(0).Height * 0.5))
                        pos.Add(New SdoPoint(pt.X - 70, inclinedY))
                        pos.Add(New SdoPoint(listLds(0).Pin.X + 10, inclinedY))
                        pos.Add(New SdoPoint(listLds(0).Pin.X, listLds(0).Pin.Y + listLds(0).Height * 0.5))
                    Else
                        '遠隔操作スイッチ0台または、ワイヤレスの場合
                        inclinedY = CType(pt.Y - iuHeight * 0.5 - 15, Integer)
                        ' Reached for 0, 1 or more than 2 controllers, or a wireless first one; pt
                        ' = (500, 400) and iuHeight = 80 give inclinedY = 345 and vertices (526,
                        ' 360), (496, 345), (405, 345), (385, 315).
                        pos.Add(New SdoPoint(pt.X + 26, pt.Y - iuHeight * 0.5))
                        pos.Add(New SdoPoint(pt.X - 4, inclinedY))
                        pos.Add(New SdoPoint(listLds(0).Pin.X + 20, inclinedY))
                        pos.Add(New SdoPoint(listLds(0).Pin.X, listLds(0).Pin.Y + listLds(0).Height * 0.5))
                    End If

                    ' 太線化オプション用の座標変換処理
                    ProcessPointList(iuShape, listLds(0), pos)

                    ' pos is passed to ProcessPointList before being copied into the vertices, so
                    ' whatever it does to the list reaches the drawn line.
                    pl.Vertexes.AddRange(pos)
                    InitializeShape(pl, abLayerKey)

                    pl.Refresh()

                    'Indoor Unit Leak Detectorが2台の場合
                    If listLds.Count = 2 Then
                        ' Links the interface square to the leak detector square; with pins (385,
                        ' 302) and (355, 302) and height 26, inclinedY2 = 330 and the vertices are
                        ' (385, 315), (381, 330), (359, 330), (355, 315).
                        Dim pl2 = page.Shapes.AddPolyline(-1)
                        Dim pos2 As New List(Of SdoPoint)
                        Dim inclinedY2 = CType(listLds(0).Pin.Y + listLds(0).Height * 0.5 + 15, Integer)

                        pos2.Add(New SdoPoint(listLds(0).Pin.X, listLds(0).Pin.Y + listLds(0).Height * 0.5))
                        pos2.Add(New SdoPoint(listLds(0).Pin.X - 4, inclinedY2))
                        pos2.Add(New SdoPoint(listLds(1).Pin.X + 4, inclinedY2))
                        pos2.Add(New SdoPoint(listLds(1).Pin.X, listLds(1).Pin.Y + listLds(1).Height * 0.5))

                        ' Here the two squares, not the unit, are passed as the endpoints for the
                        ' point adjustment.
                        ProcessPointList(listLds(0), listLds(1), pos2)

                        pl2.Vertexes.AddRange(pos2)
                        InitializeShape(pl2, abLayerKey)
                        pl2.Refresh()
                    End If

                    '-------------- Power supply wiring
                    If qtyRc <> 2 OrElse iu.RemoteControllers.First.IsWireless Then
                        'Remote controllers must be 0 or wireless
                        Dim typeKey = WireTypeKeys.二本

                        ' The condition is the opposite of the one that chose the two-controller
                        ' route, so the mark only appears on the route that runs along the unit's
                        ' edge. It is centred on the X midpoint of the first polyline's bounds at
                        ' inclinedY, and the AB label sits 13 units closer to the unit.
                        AddMarkForPowerSupplyWiring(page, New SdoPoint(pl.WorkDatas.GetRectRegion.Center.X, inclinedY),
                                                    typeKey, abLayerKey, False, 1)
                        text = CType(AddText(page, ABStr, abLayerKey, New SdoPoint(pl.WorkDatas.GetRectRegion.Center.X, inclinedY - 13),
                                             SdoShapePinTypes.CenterMiddle, 1), SdoTextShape)
                        text.Refresh()
                    End If
                End If
            End If
        Else
            'No View Wiring
            Dim isView As Boolean = False
            ' Any remote controller, wired or wireless, makes the "R" letter appear.
            If iu.RemoteControllers.Count >= 1 Then isView = True

            '-------------- Remote Control Switches
            'Draws circle
            If isView Then
                Dim p = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + idxLayer * 20, pt.Y + iuHeight * 0.5 + 10)
                circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                text = CType(AddText(page, "R", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                text.Refresh()
                group.Clear()
                group.Add(text)
                group.Add(circle)
                page.Shapes.AddGroup(group, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
                idxLayer += 1
            End If

            '-------------- Battery Kit
            If iu.HasBatteryKit Then
                ' The order R, B, I, L fixes the slots, so a missing accessory leaves no gap in
                ' the row.
                Dim p = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + idxLayer * 20, pt.Y + iuHeight * 0.5 + 10)
                circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                text = CType(AddText(page, "B", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                text.Refresh()
                group.Clear()
                group.Add(text)
                group.Add(circle)
                page.Shapes.AddGroup(group, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
                idxLayer += 1
            End If

            '-------------- Indoor Unit Interface
            If iu.HasLeakDetectorInterface Then
                ' Unlike the wired branch, the interface here is only a circled letter and is not
                ' recorded in optLdifShapes.
                Dim p = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + idxLayer * 20, pt.Y + iuHeight * 0.5 + 10)
                circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                text = CType(AddText(page, "I", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                text.Refresh()
                group.Clear()
                group.Add(text)
                group.Add(circle)
                page.Shapes.AddGroup(group, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
                idxLayer += 1
            End If

            '-------------- Indoor Unit Leak Detector
            If iu.HasLeakDetector Or iu.LDInclude Then
                ' Or evaluates both flags, and unlike the wired branches LDInclude alone is
                ' enough, with no ViewPiping check.
                Dim p = New SdoPoint(pt.X - iuWidth * 0.5 + 15 + idxLayer * 20, pt.Y + iuHeight * 0.5 + 10)
                circle = page.Shapes.AddCircle(p, 7, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
                text = CType(AddText(page, "L", layerKey, p, SdoShapePinTypes.CenterMiddle, 0.8), SdoTextShape)
                text.Refresh()
                group.Clear()
                group.Add(text)
                group.Add(circle)
                page.Shapes.AddGroup(group, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key).Refresh()
                idxLayer += 1
            End If

        End If
    End Sub

End Class
