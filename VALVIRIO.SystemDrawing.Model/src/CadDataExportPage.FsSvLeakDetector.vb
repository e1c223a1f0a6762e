' Draws the optional leak-detector markings beside a flow-selector or shutoff-valve shape on a CAD
' export page, as part of the CadDataExportPage class. The unit's option flags are read only when
' ViewWiring is on. They decide which of three marks are drawn: an interface box, a battery-kit
' circle and a leak-detector box. All three are placed from one anchor point derived from the
' owner shape and the chosen side. When both boxes exist, a polyline joins them and carries a
' wiring mark. The extra shapes are collected in an FsSvOptLDI object attached to the interface
' box, and that box is recorded per page in the optLdifShapes dictionary.
Imports ST.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports ST.Common
Imports Belnedex.CadDrawing

Partial Public Class CadDataExportPage

    ''' <summary>概要とシステムの斜視をするために、オプションLDIFの番号を追加する
    ''' information for optional LDIF on sv.
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="isUpperSide">true if is upper side, false if is lower side.</param>
    Private Sub addFsSvLeakDetector(ByVal page As SdoPage,
                                    ByVal ownerShape As SdoShape,
                                    ByVal unitInfo As ISystemObject,
                                    Optional ByVal isUpperSide As Boolean = True)

        ' Any unit type other than these two leaves both variables Nothing, and the method returns
        ' before drawing.
        Dim fsSv As FlowSelector = TryCast(unitInfo, FlowSelector)
        Dim heatSource As ShutoffValve = TryCast(unitInfo, ShutoffValve)

        If (fsSv IsNot Nothing OrElse
            heatSource IsNot Nothing) = False Then
            Exit Sub
        End If

        Dim hasBatteryKit As Boolean = False
        Dim hasInterface As Boolean = False
        Dim hasLeakDetector As Boolean = False
        ' When ViewWiring is off, all three flags stay False, so that case always ends at the
        ' empty-list exit below.
        If ViewWiring Then
            If fsSv IsNot Nothing Then
                hasBatteryKit = fsSv.HasLDIFBatteryKit
                hasInterface = fsSv.HasLeakDetectorInterface
                hasLeakDetector = fsSv.HasLeakDetector
            ElseIf heatSource IsNot Nothing Then
                hasBatteryKit = heatSource.HasLDIFBatteryKit
                hasInterface = heatSource.HasLeakDetectorInterface
                hasLeakDetector = heatSource.HasLeakDetector
            End If
        End If


        ' The letters only test whether any option is present; nothing is drawn from this list.
        Dim alphasForOptionLDIF As New List(Of String)
        If hasBatteryKit Then
            alphasForOptionLDIF.Add("B")
        End If

        If hasInterface Then
            alphasForOptionLDIF.Add("I")
        End If

        If hasLeakDetector Then
            alphasForOptionLDIF.Add("L")
        End If

        If alphasForOptionLDIF.Any = False Then
            Exit Sub
        End If


        Dim ldifShapes As New List(Of SdoShape)
        Dim ldifShape As SdoShape

        Dim optLdifPtnsText As SdoTextShape = Nothing
        ' Radius of the circles around the "I" and "L" letters; the battery circle uses 5.
        Dim optLdifRedius As Integer = 7
        Dim centerOfFsSv As SdoPoint = ownerShape.GetRegion.GetRectRegion.Center
        Dim ldifKitCenterPt As SdoPoint

        ' Upper side: 100 to the right of the owner centre and 20 past its half-height edge, e.g.
        ' centre (500, 300) and height 40 give (600, 340). Lower side: left of the owner by half
        ' its width plus 52, and 20 lower in Y, e.g. width 60 gives (418, 280).
        If isUpperSide Then
            ldifKitCenterPt = New SdoPoint(centerOfFsSv.X + 100,
                                           centerOfFsSv.Y + ownerShape.Height / 2 + 20)
        Else
            ldifKitCenterPt = New SdoPoint(centerOfFsSv.X - ownerShape.Width / 2 - 52,
                                           centerOfFsSv.Y - 20)


        End If

        Dim ldifInterface As SdoShape = Nothing
        Dim nearIndoorUnit As Boolean = False


        ' Built while nearIndoorUnit is still False; the computed value is copied in near the end.
        Dim fsSvOptLDI As New FsSvOptLDI(isUpperSide, nearIndoorUnit)


        If hasInterface Then
            Dim ldifInterfaceRectSize As New SdoSize(26, 26)
            Dim ldifInterfaceCenterPt As New SdoPoint(ldifKitCenterPt)
            ' The box is created at the origin with a size of 26 by 26, then moved by pinning its
            ' centre to the anchor.
            ldifInterface = page.Shapes.AddRectangle(New SdoPoint(0, 0),
                                                         New SdoPoint(ldifInterfaceRectSize.Width, ldifInterfaceRectSize.Height),
                                                         -1)
            ' nearIndoorUnit becomes True only on the lower side, and for a flow selector only
            ' when its Master is not multi.
            If TypeOf unitInfo Is FlowSelector Then
                If fsSv.Master.IsMulti = False Then
                    If isUpperSide = False Then
                        nearIndoorUnit = True
                    End If
                End If
            ElseIf TypeOf unitInfo Is ShutoffValve Then
                If isUpperSide = False Then
                    nearIndoorUnit = True
                End If
            End If

            InitializeShape(ldifInterface, IndoorUnitTextLayerName)
            ldifInterface.PinType = SdoShapePinTypes.CenterMiddle
            ldifInterface.Pin = ldifInterfaceCenterPt
            ldifInterface.Refresh()

            ldifShapes.Add(ldifInterface)

            ldifShape = page.Shapes.AddCircle(ldifInterfaceCenterPt,
                                              optLdifRedius,
                                              page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
            ' The interface box itself is not put in OtherShapes; it carries fsSvOptLDI as its Tag
            ' instead.
            fsSvOptLDI.OtherShapes.Add(ldifShape)

            optLdifPtnsText = AddText(page, "I", IndoorUnitTextLayerName, ldifInterfaceCenterPt, SdoShapePinTypes.CenterMiddle, 0.8)

            optLdifPtnsText.Refresh()
            fsSvOptLDI.OtherShapes.Add(optLdifPtnsText)

            'if battery
            If hasBatteryKit Then
                Dim batteryKitPt As New SdoPoint(ldifInterface.RectRegion.X1, ldifInterface.RectRegion.Y2)
                batteryKitPt.X += 5
                batteryKitPt.Y += 6
                ldifShape = page.Shapes.AddCircle(batteryKitPt, 5, page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)

                fsSvOptLDI.OtherShapes.Add(ldifShape)
                optLdifPtnsText = AddText(page, "B", IndoorUnitTextLayerName, batteryKitPt, SdoShapePinTypes.CenterMiddle, 0.5)

                optLdifPtnsText.Refresh()
                fsSvOptLDI.OtherShapes.Add(optLdifPtnsText)


            End If

        End If

        Dim ldlshape As SdoShape = Nothing

        If hasLeakDetector Then
            Dim ldLeftRectSize As New SdoSize(26, 26)
            Dim ldiLeftRectCenterPt As New SdoPoint(ldifKitCenterPt)

            ' With an interface present, the leak-detector box moves 30 left of the anchor; with
            ' 26-wide boxes this leaves a 4-unit gap, e.g. centres at 570 and 600.
            If hasInterface Then
                ldiLeftRectCenterPt.X -= 30
            End If

            ldlshape = page.Shapes.AddRectangle(New SdoPoint(0, 0),
                                                New SdoPoint(ldLeftRectSize.Width, ldLeftRectSize.Height), -1)

            InitializeShape(ldlshape, IndoorUnitTextLayerName)
            ldlshape.PinType = SdoShapePinTypes.CenterMiddle
            ldlshape.Pin = ldiLeftRectCenterPt
            ldlshape.Refresh()

            ldifShapes.Add(ldlshape)
            ' Unlike the interface box, this box is added to OtherShapes.
            fsSvOptLDI.OtherShapes.Add(ldlshape)

            ldifShape = page.Shapes.AddCircle(ldiLeftRectCenterPt,
                                              optLdifRedius,
                                              page.Layers.ItemOfText(IndoorUnitTextLayerName).Key)
            fsSvOptLDI.OtherShapes.Add(ldifShape)

            optLdifPtnsText = AddText(page, "L", IndoorUnitTextLayerName, ldiLeftRectCenterPt, SdoShapePinTypes.CenterMiddle, 0.8)

            optLdifPtnsText.Refresh()
            fsSvOptLDI.OtherShapes.Add(optLdifPtnsText)

        End If

        ' A count of two means both the interface and the leak detector were drawn; only then is a
        ' connecting line added.
        If ldifShapes.Count = 2 Then
            Dim layerName As String = AbLineLayerName

            Dim pline As SdoPolylineShape
            Dim vexs As List(Of SdoPoint)
            Dim shape1 As SdoShape
            Dim shape2 As SdoShape

            pline = page.Shapes.AddPolyline(-1)
            vexs = New List(Of SdoPoint)
            ' shape1 is the shape with the smaller pin X, with ties going to the first, so the
            ' vertices run left to right. E.g. centres (570,340) and (600,340) with height 26 give
            ' the vertices (570,353), (574,368), (596,368) and (600,353).
            shape1 = IIf(ldifShapes(0).Pin.X <= ldifShapes(1).Pin.X, ldifShapes(0), ldifShapes(1))
            shape2 = IIf(ldifShapes(0).Pin.X <= ldifShapes(1).Pin.X, ldifShapes(1), ldifShapes(0))

            'shape1(bottom), right
            vexs.Add(New SdoPoint(shape1.Pin.X,
                                shape1.Pin.Y + shape1.Height / 2))
            vexs.Add(New SdoPoint(shape1.Pin.X + 4,
                                shape1.Pin.Y + shape1.Height * 0.5 + 15))

            'shape2(bottom), left
            vexs.Add(New SdoPoint(shape2.Pin.X - 4,
                                shape2.Pin.Y + shape2.Height * 0.5 + 15))
            vexs.Add(New SdoPoint(shape2.Pin.X,
                                shape2.Pin.Y + shape2.Height / 2))

            ' The vertices pass through ProcessPointList, with the shapes in their original list
            ' order, before they are added to the polyline.
            ProcessPointList(ldifShapes(0), ldifShapes(1), vexs)

            pline.Vertexes.AddRange(vexs)
            InitializeShape(pline, layerName)
            pline.Refresh()

            fsSvOptLDI.OtherShapes.Add(pline)

            ' The wiring mark sits at the horizontal centre of the polyline's bounds, on their Y2
            ' edge; the shapes it returns join OtherShapes.
            Dim pt As New SdoPoint(pline.WorkDatas.GetRectRegion.Center.X, pline.WorkDatas.GetRectRegion.Y2)
            Dim forWire As WireTypeKeys = WireTypeKeys.二本
            Dim sbo = AddMarkForPowerSupplyWiring(page, pt, forWire, layerName, False, 1)

            fsSvOptLDI.OtherShapes.AddRange(sbo)
        End If


        ' Set here because the constructor received the value before it was computed.
        fsSvOptLDI.NearIndoorUnit = nearIndoorUnit


        ' Only groups with an interface box are registered; a leak detector alone is drawn but not
        ' recorded. Each page's list is created on first use.
        If ldifInterface IsNot Nothing Then
            ldifInterface.Tag = fsSvOptLDI

            If Me.optLdifShapes.ContainsKey(page) = False Then
                Me.optLdifShapes(page) = New List(Of SdoShape)
            End If

            Me.optLdifShapes(page).Add(ldifInterface)

        End If

    End Sub

End Class
