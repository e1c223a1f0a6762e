' Rebuilds the wiring-decoration overlay for one floor of an equipment drawing. It sorts the
' floor's black-box shapes into indoor units, ventilators and one outdoor unit, then clears the
' decoration layer. It redraws model-number comments, remote-controller and group wiring,
' flow-selector and leak-detector-interface copies with their accessory icons, and PMV kit copies.
' Helper methods append polylines to local point lists, and drawingWiring renders those lists only
' after every helper has run. All drawing goes through the shared _ts context and the mainLayer
' and decorationLayer fields, which are switched to floor-specific keys in building mode before
' any helper is called.
Imports Belnedex.DrawingObjects

Partial Public Class AutoWiring


#Region "Methods"
#Region "配線装飾を描く"

    ''' <summary>
    ''' 配線の装飾を描きます。
    ''' </summary>
    ''' <param name="isReport">帳票かどうか</param>        
    Public Sub DrawWiringDecoration(Optional ByVal isReport As Boolean = False, Optional ByVal floorkey As Integer = -1)
        ' The default of -1, or any negative value, is replaced by _ts.ActiveFloorKey, so callers
        ' can pass an explicit key to decorate a floor other than the one shown.
        Dim localFloorKey As Integer = floorkey
        Dim localDecorationLayerKey As GlobalModule.ReservedLayerKeys
        Dim singleFSLayerKey As GlobalModule.ReservedLayerKeys
        ' These are filled from the black-box shapes below: indoor units go in one list,
        ' ventilators and ERV kits share the other, and only the first outdoor unit found is kept
        ' in outdoorUnit0.
        Dim indoorUnitList As List(Of SdoShape) = New List(Of SdoShape)
        Dim ventilatorList As List(Of SdoShape) = New List(Of SdoShape)
        Dim outdoorUnit0 As SdoShape = Nothing


        localDecorationLayerKey = GlobalModule.ReservedLayerKeys.Unit
        ' Get current floor key.
        If localFloorKey < 0 Then localFloorKey = _ts.ActiveFloorKey

        ' Per-floor layer keys are used only when the project is a building and has at least one
        ' floor; otherwise this method leaves mainLayer and decorationLayer unchanged.
        If _ts.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso _ts.Floors.Any Then
            ' Get main layer and decoration layer on current floor.
            mainLayer = _ts.ConvertToFloorLayerKey(mainLayer, localFloorKey)
            ' mainLayer and decorationLayer are class fields rather than locals, so the
            ' floor-specific keys assigned here remain in place after the method returns.
            decorationLayer = _ts.ConvertToFloorLayerKey(decorationLayer, localFloorKey)
            isIndividualFloors = True

            localDecorationLayerKey = _ts.ConvertToFloorLayerKey(localDecorationLayerKey, localFloorKey)

            '別フロアからリモコンを移してきた場合でも配線装飾を表示するようにする
            ' Copy remote controllers from other floors to the current floor.
            Dim remoteControllers = From rc As Riser In _ts.Risers
                                    Where rc.FloorKey = localFloorKey AndAlso
                                          rc.ConnectedIU IsNot Nothing AndAlso
                                          Not rc.InCurrentFloor
            ' Risers assigned to this floor that have a connected indoor unit but are not
            ' InCurrentFloor get a copy on this page, so their wiring decoration still has a
            ' controller shape to attach to.
            If remoteControllers.Any Then
                For Each rc As Riser In remoteControllers
                    ' AddShapeCopy yields a set of shapes, and each one is put on the main layer
                    ' and move-locked so the copy cannot be dragged independently.
                    For Each shape As SdoShape In _ts.SdoPage.Shapes.AddShapeCopy(rc.Shape, Nothing, Nothing, True)
                        shape.LayerKey = mainLayer
                        shape.MoveLocked = True
                        shape.Refresh()
                    Next
                Next
            End If

        End If

        ' Obtain black box image on current floor.
        Dim blackBoxes = From shape As SdoShape In _ts.SdoPage.Shapes
                         Where shape.LayerKey = GlobalModule.ReservedLayerKeys.BlackBox OrElse
                               shape.LayerKey = _ts.ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.BlackBox, localFloorKey)
        ' The query above accepts both the unconverted BlackBox key and this floor's converted
        ' key. Shapes with no Tag are skipped before the type tests. A shape only ever adds to the
        ' list matching its Tag type.
        For Each shape As SdoShape In blackBoxes
            If shape.Tag Is Nothing Then Continue For
            If TypeOf shape.Tag Is IndoorUnit Then indoorUnitList.Add(shape)
            If TypeOf shape.Tag Is Ventilator Then ventilatorList.Add(shape)
            If TypeOf shape.Tag Is ERVKit Then ventilatorList.Add(shape)
            ' Only the first outdoor unit in page order is kept, and it is the only outdoor unit
            ' whose model number is redrawn below.
            If outdoorUnit0 Is Nothing AndAlso TypeOf shape.Tag Is OutdoorUnit Then outdoorUnit0 = shape
        Next

        ' With no indoor units or ventilators on the floor, only outdoor-level links are drawn.
        ' The Mod 1000 test matches layer keys that differ only above the thousands, so keys such
        ' as 10 and 2010 both pass.
        If Not indoorUnitList.Any AndAlso Not ventilatorList.Any Then
            If outdoorUnit0 IsNot Nothing Then
                If _ts.SdoPage.Shapes.Where(Function(shape As SdoShape) shape.LayerKey Mod 1000 = 10 AndAlso
                                                shape.Tag IsNot Nothing AndAlso TypeOf shape.Tag Is IndoorUnit).Count > 0 Then
                    drawCentralControlLink(localFloorKey)
                    _ts.CollectShapeOrder(_ts.SdoPage.Shapes)
                End If
            End If
            drawLineBetweenOUs(localFloorKey)
            ' Execution continues past this point only if at least one leak-detector interface is
            ' Closed; otherwise the method returns without clearing or redrawing the decoration
            ' layer.
            If Not _ts.LeakDetectorIFs.Any(Function(ldif) ldif.IsOpen = GlobalModule.IsLeakDetectorIFOpen.Closed) Then Exit Sub
        End If


        ' Each inner list is one polyline. Helpers and the leak-detector section append to these
        ' lists, and the lists are rendered together near the end.
        Dim remoteControllerLineMark As List(Of List(Of Point)) = New List(Of List(Of Point))
        Dim remoteControllerLine As List(Of List(Of Point)) = New List(Of List(Of Point))
        Dim GroupLineMark As List(Of List(Of Point)) = New List(Of List(Of Point))
        Dim blackBoxShape As SdoShape

        ' Clearing the entire decoration layer before redrawing means a repeated call replaces the
        ' previous decoration instead of stacking a second copy on it.
        singleFSLayerKey = decorationLayer
        _ts.SdoPage.Shapes.RemoveAll(singleFSLayerKey)

        Dim abWiringComments As New List(Of SdoShape)
        For Each shape As SdoShape In _ts.SdoPage.Shapes
            ' Only text shapes on the main layer that carry a Comment tag are examined, and of
            ' those only outdoor and indoor model-number comments are selected.
            If shape.LayerKey <> mainLayer OrElse TypeOf shape IsNot SdoTextShape OrElse shape.Tag Is Nothing OrElse Not TypeOf (shape.Tag) Is Comment Then Continue For
            Dim status As CommentStatusKeys = CType(shape.Tag, Comment).Status
            If status = CommentStatusKeys.OU_ModelNumber OrElse status = CommentStatusKeys.IU_ModelNumber Then
                abWiringComments.Add(shape)
            End If
        Next
        ' The selected shapes are removed in a second loop so the page's shape collection is not
        ' modified while it is being enumerated.
        For Each shape As SdoTextShape In abWiringComments
            _ts.SdoPage.Shapes.Remove(shape, True)
        Next


        For Each blackBoxShape In indoorUnitList
            ' Model numbers are redrawn for every indoor unit, using isReport to decide the report
            ' variant.
            drawModelNo(blackBoxShape, isReport)
        Next
        '室外機
        If outdoorUnit0 IsNot Nothing Then
            ' The outdoor unit's model number is always drawn in the non-report form, whatever
            ' isReport is.
            drawModelNo(outdoorUnit0, False)
        End If

        ' Draw leak detector.
        drawLeakDetector_Outdoor(singleFSLayerKey)

        ' Indoor units take precedence, so ventilators get remote-controller and group wiring only
        ' on floors with no indoor units. When both lists are empty, the Else branch runs with an
        ' empty ventilator list.
        If indoorUnitList.Any Then
            ' ******************************
            ' *    Remote controls loop
            ' ******************************
            ' Draw remote controller with m-connection first.
            drawRemoteControls(indoorUnitList, singleFSLayerKey, remoteControllerLine)
            ' Draw wiring that connects indoor units in same group.
            drawGroupSettingsIndoors(indoorUnitList, singleFSLayerKey, GroupLineMark)
        Else
            ' ******************************
            ' *    Remote controls loop
            ' ******************************
            ' Draw remote controller with m-connection first.
            drawRemoteControls(ventilatorList, singleFSLayerKey, remoteControllerLine)
            ' Draw wiring that connects indoor units in same group.
            drawGroupSettingsVentilators(ventilatorList, singleFSLayerKey, GroupLineMark)
        End If

        ' Single-FS icons and multi-FS address shapes are collected by key from the whole page,
        ' not only this floor's layer, and are removed before the single flow selectors are
        ' redrawn.
        If _ts.UseFsUnit <> GlobalModule.UseFsUnits.none Then
            Dim fsLayerKey As Integer = decorationLayer
            Dim fsSvIconList As New List(Of Integer)
            For Each iconShape As SdoShape In _ts.SdoPage.Shapes.Where(
                                    Function(shape As SdoShape)
                                        Return shape.Tag IsNot Nothing AndAlso
                                            ((TypeOf shape.Tag Is GlobalModule.FsSvIconAttribute AndAlso
                                              CType(shape.Tag, GlobalModule.FsSvIconAttribute).IsSingle) OrElse
                                             (TypeOf shape.Tag Is GlobalModule.MultiFsSvAddressAttribute))
                                    End Function)
                fsSvIconList.Add(iconShape.Key)
            Next

            For Each key As Integer In fsSvIconList
                _ts.SdoPage.Shapes.Remove(key, True)
            Next
            '単体FS
            For Each singleFS As FlowSelector In _ts.FlowSelectors.Where(Function(fs) Not fs.Master.IsMulti)
                ' The image is created with layer key -1 and then assigned to the decoration
                ' layer. Because it lives there, the RemoveAll at the start of the next call
                ' removes it again. Size, pin type and pin position are copied from the flow
                ' selector's own shape.
                Dim fsImage As SdoImageShape = _ts.SdoPage.Shapes.AddImage(singleFS.Shape.Pin, singleFS.Shape.Image, -1)
                fsImage.Tag = "FS"
                fsImage.Width = singleFS.Shape.Width
                fsImage.Height = singleFS.Shape.Height
                fsImage.PinType = singleFS.Shape.PinType
                fsImage.MoveLocked = True
                fsImage.LayerKey = fsLayerKey
                fsImage.Refresh()

                If singleFS.NameText IsNot Nothing Then
                    For Each nt As SdoShape In _ts.SdoPage.Shapes.AddShapeCopy(singleFS.NameText.Shape, Nothing, Nothing, True)
                        nt.Tag = "FS"
                        nt.LayerKey = fsLayerKey
                        nt.MoveLocked = True
                        nt.Refresh()
                    Next
                End If
                If singleFS.RoomNameText IsNot Nothing Then
                    For Each nt As SdoShape In _ts.SdoPage.Shapes.AddShapeCopy(singleFS.RoomNameText.Shape, Nothing, Nothing, True)
                        nt.Tag = "FS"
                        nt.LayerKey = fsLayerKey
                        nt.MoveLocked = True
                        nt.Refresh()
                    Next
                End If
                ' DrawFsSvIcons redraws the icons that were removed just above, now on the
                ' decoration layer.
                _ts.Drawing.DrawFsSvIcons(singleFS, Nothing, fsLayerKey, False, Nothing)
            Next
        End If

        'PMVキット
        For Each kit As PmvKit In _ts.PMVKits.Where(Function(pk) pk.UnitNo = False)
            ' Only PMV kits whose UnitNo is False are cloned. The clones go on the main layer
            ' tagged "Clone", not on the decoration layer.
            For Each cloneShape As SdoShape In _ts.SdoPage.Shapes.AddShapeCopy(kit.Shape, Nothing, Nothing, True)
                cloneShape.Tag = "Clone"
                cloneShape.LayerKey = mainLayer
                cloneShape.MoveLocked = True
                cloneShape.Refresh()
            Next
        Next

        ' All leak-detector-interface accessory icons are removed first. Each Opened interface
        ' then gets a locked image copy, copies of its texts, and find-or-create handling for its
        ' battery, ventilation and leak-detector icons.
        If _ts.isR32VRF Then
            Dim ldIFLayerKey As Integer = decorationLayer
            Dim ldIFAccIconList As New List(Of Integer)
            For Each accIconShape As SdoShape In _ts.SdoPage.Shapes.Where(
                Function(shape As SdoShape)
                    Return shape.Tag IsNot Nothing AndAlso Not shape.Tag Is Nothing AndAlso
                    TypeOf shape.Tag Is GlobalModule.LdIFAccIcon
                End Function)
                ldIFAccIconList.Add(accIconShape.Key)
            Next

            For Each key As Integer In ldIFAccIconList
                _ts.SdoPage.Shapes.Remove(key, True)
            Next

            For Each ldIF As LeakDetectorIF In _ts.LeakDetectorIFs.Where(Function(lf) lf.IsOpen = GlobalModule.IsLeakDetectorIFOpen.Opened)
                ' This mirrors the flow-selector copy: the image is created with layer -1 and then
                ' moved to the decoration layer, tagged "LdIF", with size and pin taken from the
                ' interface's shape.
                Dim rectImage As SdoImageShape = _ts.SdoPage.Shapes.AddImage(ldIF.Shape.Pin,
                    ldIF.Shape.Image,
                    -1)
                rectImage.Tag = "LdIF"
                rectImage.Width = ldIF.Shape.Width
                rectImage.Height = ldIF.Shape.Height
                rectImage.PinType = ldIF.Shape.PinType
                rectImage.MoveLocked = True
                rectImage.LayerKey = ldIFLayerKey
                rectImage.Refresh()

                If ldIF.NameText IsNot Nothing Then
                    For Each nt As SdoShape In _ts.SdoPage.Shapes.AddShapeCopy(ldIF.NameText.Shape, Nothing, Nothing, True)
                        nt.Tag = "LdIF"
                        nt.LayerKey = ldIFLayerKey
                        nt.MoveLocked = True
                        nt.Refresh()
                    Next
                End If
                If ldIF.RoomNameText IsNot Nothing Then
                    For Each nt As SdoShape In _ts.SdoPage.Shapes.AddShapeCopy(ldIF.RoomNameText.Shape, Nothing, Nothing, True)
                        nt.Tag = "LdIF"
                        nt.LayerKey = ldIFLayerKey
                        nt.MoveLocked = True
                        nt.Refresh()
                    Next
                End If

                'バッテリーキットの表示
                Dim bdImage As SdoImageShape = Nothing
                ' The search looks for an existing battery-kit icon owned by this same interface
                ' object, compared by reference, so it can be reused instead of duplicated.
                For Each bd As SdoShape In _ts.SdoPage.Shapes.Where(Function(s) s.Tag IsNot Nothing AndAlso
                                                                TypeOf s.Tag Is GlobalModule.LdIFAccIcon)
                    Dim icon As GlobalModule.LdIFAccIcon = TryCast(bd.Tag, GlobalModule.LdIFAccIcon)
                    If icon IsNot Nothing _
                        AndAlso icon.OwnerLdIF Is ldIF AndAlso icon.Type = GlobalModule.LdIFAccType.BatteryKit Then
                        bdImage = bd
                        Exit For
                    End If
                Next
                If ldIF.HasBatteryKit Then
                    ' The pin is shifted left by half the width and down by half the height. For
                    ' example, a pin at (100,50) on a 40x20 image gives (80,60), where the 10x10
                    ' icon is pinned at its left-top corner.
                    Dim bdPoint As New SdoPoint(rectImage.Pin)
                    bdPoint.X -= rectImage.Width / 2
                    bdPoint.Y += rectImage.Height / 2
                    If bdImage Is Nothing Then
                        Dim gbd As New GlobalModule.LdIFAccIcon
                        gbd.Type = GlobalModule.LdIFAccType.BatteryKit
                        gbd.OwnerLdIF = ldIF
                        Dim bdImageDummty As Image = My.Resources.d_battery
                        bdImage = _ts.SdoPage.Shapes.AddImage(bdPoint, bdImageDummty, singleFSLayerKey)
                        bdImage.Width = 10
                        bdImage.Height = 10
                        bdImage.PinType = SdoShapePinTypes.LeftTop
                        bdImage.MoveLocked = True
                        bdImage.SizeLocked = True
                        bdImage.Tag = gbd
                    Else
                        ' An existing icon is only moved to the recomputed point and keeps its own
                        ' size and tag.
                        bdImage.Pin = bdPoint
                    End If
                    bdImage.Refresh()
                Else
                    ' When the interface no longer has a battery kit, any icon found for it is
                    ' removed so it does not linger.
                    If bdImage IsNot Nothing Then
                        _ts.SdoPage.Shapes.Remove(bdImage, True)
                    End If
                End If

                'Ventilationの表示
                Dim vdImage As SdoImageShape = Nothing
                ' Ventilation icons are matched by owner and type in the same way as battery
                ' icons, one per interface.
                For Each vd As SdoShape In _ts.SdoPage.Shapes.Where(Function(s) s.Tag IsNot Nothing AndAlso
                                                                TypeOf s.Tag Is GlobalModule.LdIFAccIcon)
                    Dim icon As GlobalModule.LdIFAccIcon = TryCast(vd.Tag, GlobalModule.LdIFAccIcon)
                    If icon IsNot Nothing _
                        AndAlso icon.OwnerLdIF Is ldIF AndAlso icon.Type = GlobalModule.LdIFAccType.Ventilation Then
                        vdImage = vd
                        Exit For
                    End If
                Next
                If ldIF.HasVentilation Then
                    Dim vdPoint As New SdoPoint(rectImage.Pin)
                    vdPoint.X -= rectImage.Width / 2
                    vdPoint.Y += rectImage.Height / 2
                    If ldIF.HasBatteryKit Then
                        ' With a battery icon present, the ventilation icon moves 13 units right,
                        ' just past the 10-unit-wide battery icon. In the example above it would
                        ' sit at (93,60).
                        vdPoint.X += 13
                    End If
                    If vdImage Is Nothing Then
                        Dim gvd As New GlobalModule.LdIFAccIcon
                        gvd.Type = GlobalModule.LdIFAccType.Ventilation
                        gvd.OwnerLdIF = ldIF
                        Dim vdImageDummty As Image = My.Resources.d_ventilation
                        vdImage = _ts.SdoPage.Shapes.AddImage(vdPoint, vdImageDummty, singleFSLayerKey)
                        vdImage.Width = 10
                        vdImage.Height = 10
                        vdImage.PinType = SdoShapePinTypes.LeftTop
                        vdImage.MoveLocked = True
                        vdImage.SizeLocked = True
                        vdImage.Tag = gvd
                    Else
                        vdImage.Pin = vdPoint
                    End If
                    vdImage.Refresh()
                Else
                    If vdImage IsNot Nothing Then
                        _ts.SdoPage.Shapes.Remove(vdImage, True)
                    End If
                End If


                'リモートエリアコントローラの表示
                Dim ldImage As SdoShape = Nothing
                ' The leak-detector icon is located the same way, and its presence decides between
                ' creating it along with its wiring and only moving it.
                For Each ld As SdoShape In _ts.SdoPage.Shapes.Where(Function(s) s.Tag IsNot Nothing AndAlso
                                                                TypeOf s.Tag Is GlobalModule.LdIFAccIcon)
                    Dim icon As GlobalModule.LdIFAccIcon = TryCast(ld.Tag, GlobalModule.LdIFAccIcon)
                    If icon IsNot Nothing _
                        AndAlso icon.Type = GlobalModule.LdIFAccType.LeakDetector AndAlso icon.OwnerLdIF Is ldIF Then
                        ldImage = ld
                        Exit For
                    End If
                Next
                If ldIF.HasLeakDetector Then
                    ' The anchor is the image region's X1 and Y2 corner, shifted 15 units left.
                    ' The icon is pinned RightMiddle at this point, so it sits to the left of the
                    ' anchor.
                    Dim pd As New SdoPoint(rectImage.RectRegion.X1, rectImage.RectRegion.Y2)
                    pd.X -= 15
                    If ldImage Is Nothing Then
                        Dim recOsImage As Image = _ts.Document.ImageManager.GetImage("leakdetector")
                        Dim ldaImage As SdoImageShape = _ts.SdoPage.Shapes.AddImage(pd, recOsImage, singleFSLayerKey)

                        ldaImage.PinType = SdoShapePinTypes.RightMiddle
                        ' The longer side is scaled to 20 and the aspect ratio is kept. For
                        ' example, a 40x20 image becomes 20x10, and a 10x30 image becomes about
                        ' 6.7x20.
                        If recOsImage.Width > recOsImage.Height Then
                            ldaImage.Width = 20
                            ldaImage.Height = 20 * (recOsImage.Height / recOsImage.Width)
                        Else
                            ldaImage.Height = 20
                            ldaImage.Width = 20 * (recOsImage.Width / recOsImage.Height)
                        End If

                        Dim ldaIcon As New GlobalModule.LdIFAccIcon
                        ldaIcon.OwnerLdIF = ldIF
                        ldaIcon.Type = GlobalModule.LdIFAccType.LeakDetector

                        ldaImage.Tag = ldaIcon
                        ldaImage.Refresh()

                        Dim localWiringList As New List(Of List(Of Point))
                        Dim w1 As New List(Of Point)
                        ' The red polyline rises from 10 below to 10 above the anchor at X = pd.X
                        ' - Width/2, which is the icon's horizontal centre under a RightMiddle
                        ' pin. It then turns right to 20 past the anchor.
                        w1.Add(New Belnedex.DrawingObjects.SdoPoint(pd.X - ldaImage.Width / 2, pd.Y + 10).ToPoint)
                        w1.Add(New Belnedex.DrawingObjects.SdoPoint(pd.X - ldaImage.Width / 2, pd.Y - 10).ToPoint)
                        w1.Add(New Belnedex.DrawingObjects.SdoPoint(pd.X + 20, pd.Y - 10).ToPoint)
                        localWiringList.Add(w1)
                        drawingWiring(singleFSLayerKey, localWiringList, Color.Red, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                        ' The horizontal line mark goes into remoteControllerLineMark, so it
                        ' appears only when that list is rendered after the helper calls below.
                        createLineMark(New Belnedex.DrawingObjects.SdoPoint(pd.X, pd.Y - 10).ToPoint, _
                                        remoteControllerLineMark, LineMarkType.Horizontal)
                        Dim IOText As SdoTextShape = _
                        drawWiringText(CType(pd.X, Integer), _
                                CType(pd.Y - 10, Integer), _
                                ABStr, _
                                singleFSLayerKey, _
                                Color.Red, _
                                SdoShapePinTypes.LeftBottom, _
                                False)
                        ' The label is created with a LeftBottom pin at 10 above the anchor and
                        ' then repinned RightMiddle, so its right edge is centred on that point.
                        IOText.PinType = SdoShapePinTypes.RightMiddle
                        IOText.Refresh()
                    Else
                        ' An existing leak-detector icon is only repositioned. Its wiring, line
                        ' mark and label are drawn only on the creation path.
                        ldImage.Pin = pd
                        ldImage.Refresh()
                    End If
                Else
                    ' When the interface has no leak detector, any icon found for it is removed.
                    If ldImage IsNot Nothing Then
                        _ts.SdoPage.Shapes.Remove(ldImage, True)
                    End If
                End If
            Next
        End If

        drawSinglePMVKit(singleFSLayerKey, localFloorKey)

        ' drawSingleFS and drawMultiFS, like drawShutoffValve below, receive
        ' remoteControllerLineMark and may append marks to it, so they must run before the line
        ' lists are rendered.
        drawSingleFS(singleFSLayerKey, remoteControllerLineMark, localFloorKey)
        drawMultiFS(singleFSLayerKey, remoteControllerLineMark, localFloorKey, isReport)
        ' After these helpers, the three point lists are drawn in red on the decoration layer, the
        ' central control link is drawn, the shape order is collected again from the page, and the
        ' links between outdoor units are drawn last.
        drawShutoffValve(singleFSLayerKey, remoteControllerLineMark, localFloorKey)

        ' *****************
        ' *   Remote wiring
        ' *****************
        ' Draw remote control line marks.
        drawingWiring(CType(decorationLayer, GlobalModule.ReservedLayerKeys), remoteControllerLineMark, Color.Red, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
        ' Draw remote control line.
        drawingWiring(CType(decorationLayer, GlobalModule.ReservedLayerKeys), remoteControllerLine, Color.Red, Nothing, GlobalModule.InstDiagramViewOption.RemoteController, Nothing, False)
        ' Draw indoor group line.
        drawingWiring(CType(decorationLayer, GlobalModule.ReservedLayerKeys), GroupLineMark, Color.Red, Nothing, GlobalModule.InstDiagramViewOption.ABwire, Nothing, False)

        ' **************************
        ' *   Central control
        ' **************************
        ' Draw central control link, if possible.
        drawCentralControlLink(localFloorKey)

        ' ***************************
        ' *   Regenerate shape order
        ' ***************************
        _ts.CollectShapeOrder(_ts.SdoPage.Shapes)

        ' *************************
        ' *   Outdoor IF connection
        ' *************************
        drawLineBetweenOUs(localFloorKey)
    End Sub

#End Region
#End Region


End Class
