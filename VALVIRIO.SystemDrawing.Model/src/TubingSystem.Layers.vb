' Sets up and removes the drawing layers of a tubing-system page, and draws its background grid.
' InitializeLayers creates the page-wide reserved layers. AddLayersByFloor, RemoveLayersByFloor
' and MoveLayersToActiveFloor work on per-floor copies of a subset of those layers, keyed as the
' reserved key plus floorKey times 1000, on this system's own page. InitializeSdoPageBackGround
' sizes the paper from the system's canvas block counts and rebuilds the shapes on the Grid layer.
' InitializeLayers creates that layer hidden, and the background routine may then show it from the
' document setting. CreateSdoRoot builds a new root that carries a source root's settings.
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.BaseCollections

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    ''' <summary>
    ''' Adds each reserved layer that the page lacks, under its display name, and sets its edit,
    ''' hit-test and visibility flags by key. Layers already on the page are skipped and keep their
    ''' current flags, so calling this again only fills in missing layers.
    ''' </summary>
    Public Shared Sub InitializeLayers(page As SdoPage)
        Dim layers = New Dictionary(Of ReservedLayerKeys, String)
        layers.Add(ReservedLayerKeys.Grid, "Grid")
        layers.Add(ReservedLayerKeys.RefrigerantTubing, "RefrigerantTubing")
        layers.Add(ReservedLayerKeys.ControlWiring, "ControlWiring")
        layers.Add(ReservedLayerKeys.ControlWiringDecoration, "ControlWiringOption")
        layers.Add(ReservedLayerKeys.PowerSupplyWiring, "PowerSupplyWiring")
        layers.Add(ReservedLayerKeys.PowerSupplyWiringDecoration, "PowerSupplyWiringDecoration")
        layers.Add(ReservedLayerKeys.Unit, "Unit")
        layers.Add(ReservedLayerKeys.Information, "Information")
        layers.Add(ReservedLayerKeys.Accessories, "Accesories")
        layers.Add(ReservedLayerKeys.Branch, "Branch")
        layers.Add(ReservedLayerKeys.RefrigerantInformation, "RefrigerantInformation")
        layers.Add(ReservedLayerKeys.TubingSize, "TubingSize")
        layers.Add(ReservedLayerKeys.TubingLength, "TubingLength")
        layers.Add(ReservedLayerKeys.Elevation, "Elevation")
        layers.Add(ReservedLayerKeys.IndoorUnitAddress, "IndoorUnitAddress")
        layers.Add(ReservedLayerKeys.Controllers, "Controllers")
        layers.Add(ReservedLayerKeys.GroupControlWire, "GroupControlWire")
        layers.Add(ReservedLayerKeys.Debug, "Debug")
        layers.Add(ReservedLayerKeys.SystemBorder, "System Border")
        layers.Add(ReservedLayerKeys.FreeText, "Free Text")
        layers.Add(ReservedLayerKeys.FreeText_RefrigerantTubing, "Free Text Refrigerant Tubing")
        layers.Add(ReservedLayerKeys.FreeText_ControlWiring, "Free Text Control Wiring")
        layers.Add(ReservedLayerKeys.FreeText_PowerSupplyWiring, "Free Text Power Supply Wiring")
        layers.Add(ReservedLayerKeys.FreeLine, "Free Line")
        layers.Add(ReservedLayerKeys.TubeAccessories, "TubeAccessories")
        layers.Add(ReservedLayerKeys.UnitComment, "UnitComment")
        layers.Add(ReservedLayerKeys.TubingSystemName, "TubingSystemName")
        layers.Add(ReservedLayerKeys.UserInterface, "UserInterface")
        layers.Add(ReservedLayerKeys.OutdoorUnit, "OutdoorUnit")
        layers.Add(ReservedLayerKeys.JointsInforMation, "JointsInforMation")
        layers.Add(ReservedLayerKeys.FreeEffect, "FreeEffect")
        layers.Add(ReservedLayerKeys.PipingAccessories, "PipingAccessories")
        layers.Add(ReservedLayerKeys.LeadLine, "LeadLine")
        layers.Add(ReservedLayerKeys.ThumbnailBack, "ThumbnailBack")
        layers.Add(ReservedLayerKeys.BackGroundImage, "BackGroundImage")

        ' The first Select sets Enabled and PointSearch, and for some keys Visible or Background.
        ' The second Select runs afterwards and forces Visible off for the wiring, border and grid
        ' layers. A key in both, such as ControlWiringDecoration, ends up locked, not
        ' point-searchable and hidden.
        For Each k In layers
            Dim key = k.Key
            Dim lay = k.Value
            If Not page.Layers.Contains(key) Then
                Dim l = page.Layers.Add(key, lay)
                Select Case k.Key
                    Case ReservedLayerKeys.ControlWiringDecoration,
                    ReservedLayerKeys.PowerSupplyWiringDecoration,
                    ReservedLayerKeys.RefrigerantInformation,
                    ReservedLayerKeys.Information, ReservedLayerKeys.GroupControlWire,
                    ReservedLayerKeys.SystemBorder, ReservedLayerKeys.FreeEffect, ReservedLayerKeys.Grid, ReservedLayerKeys.PipingAccessories, ReservedLayerKeys.LeadLine, ReservedLayerKeys.ThumbnailBack
                        l.Enabled = False
                        l.PointSearch = False
                    ' Branch and TubeAccessories shapes cannot be edited, but PointSearch stays on
                    ' so they can still be found by point.
                    Case ReservedLayerKeys.Branch, ReservedLayerKeys.TubeAccessories
                        l.Enabled = False
                        l.PointSearch = True
                    Case ReservedLayerKeys.TubingSize, ReservedLayerKeys.Elevation, ReservedLayerKeys.Debug
                        l.Enabled = False
                        l.PointSearch = False
                        l.Visible = False
                    ' The background-image layer is the only one marked Background, and it stays
                    ' visible while locked against editing and point search.
                    Case ReservedLayerKeys.BackGroundImage
                        l.Enabled = False
                        l.PointSearch = False
                        l.Visible = True
                        l.Background = True
                    ' Every key not listed above, such as Unit or RefrigerantTubing, is editable
                    ' and point-searchable; its Visible flag is left as Add created it unless the
                    ' next Select clears it.
                    Case Else
                        l.Enabled = True
                        l.PointSearch = True
                End Select
                Select Case k.Key
                    Case ReservedLayerKeys.ControlWiring,
                    ReservedLayerKeys.ControlWiringDecoration,
                    ReservedLayerKeys.PowerSupplyWiring,
                    ReservedLayerKeys.PowerSupplyWiringDecoration,
                    ReservedLayerKeys.GroupControlWire,
                    ReservedLayerKeys.SystemBorder,
                    ReservedLayerKeys.FreeText_ControlWiring,
                    ReservedLayerKeys.FreeText_PowerSupplyWiring,
                    ReservedLayerKeys.Grid
                        l.Visible = False
                End Select
            End If
        Next
    End Sub


    ''' <summary>
    ''' Creates the floor-specific copy of each layer in this subset on this system's page and uses
    ''' the same flag tables as InitializeLayers. A floor layer therefore behaves like its page-wide
    ''' counterpart. Case entries for keys absent from this subset, such as Grid or SystemBorder,
    ''' never match here.
    ''' </summary>
    Public Sub AddLayersByFloor(floorKey As Integer)
        Dim layers = New Dictionary(Of ReservedLayerKeys, String)
        layers.Add(ReservedLayerKeys.RefrigerantTubing, "RefrigerantTubing")
        layers.Add(ReservedLayerKeys.ControlWiring, "ControlWiring")
        layers.Add(ReservedLayerKeys.ControlWiringDecoration, "ControlWiringOption")
        layers.Add(ReservedLayerKeys.PowerSupplyWiring, "PowerSupplyWiring")
        layers.Add(ReservedLayerKeys.PowerSupplyWiringDecoration, "PowerSupplyWiringDecoration")
        layers.Add(ReservedLayerKeys.Unit, "Unit")
        layers.Add(ReservedLayerKeys.Accessories, "Accesories")
        layers.Add(ReservedLayerKeys.TubingLength, "TubingLength")
        layers.Add(ReservedLayerKeys.UnitComment, "UnitComment")
        layers.Add(ReservedLayerKeys.JointsInforMation, "JointsInforMation")
        layers.Add(ReservedLayerKeys.LeadLine, "LeadLine")
        layers.Add(ReservedLayerKeys.BackGroundImage, "BackGroundImage")

        For Each k In layers
            ' Encodes the floor into the layer key. A base key value of 5 on floor 2 becomes 2005,
            ' and 2005 Mod 1000 gives 5 back for the Select below. Floor 0 yields the plain
            ' reserved keys, which already exist if InitializeLayers ran, so the Contains check
            ' skips them. The round trip holds only while base key values stay below 1000 and
            ' floorKey is not negative.
            Dim key = CInt(k.Key) + floorKey * 1000
            Dim lay = k.Value
            If Not SdoPage.Layers.Contains(key) Then
                Dim l = SdoPage.Layers.Add(key, lay)
                Select Case key Mod 1000
                    Case ReservedLayerKeys.ControlWiringDecoration,
                    ReservedLayerKeys.PowerSupplyWiringDecoration,
                    ReservedLayerKeys.RefrigerantInformation,
                    ReservedLayerKeys.Information, ReservedLayerKeys.GroupControlWire,
                    ReservedLayerKeys.SystemBorder, ReservedLayerKeys.FreeEffect, ReservedLayerKeys.Grid, ReservedLayerKeys.PipingAccessories, ReservedLayerKeys.LeadLine, ReservedLayerKeys.ThumbnailBack
                        l.Enabled = False
                        l.PointSearch = False
                    Case ReservedLayerKeys.Branch, ReservedLayerKeys.TubeAccessories
                        l.Enabled = False
                        l.PointSearch = True
                    Case ReservedLayerKeys.TubingSize, ReservedLayerKeys.Elevation, ReservedLayerKeys.Debug
                        l.Enabled = False
                        l.PointSearch = False
                        l.Visible = False
                    Case ReservedLayerKeys.BackGroundImage
                        l.Enabled = False
                        l.PointSearch = False
                        l.Visible = True
                        l.Background = True
                    Case Else
                        l.Enabled = True
                        l.PointSearch = True
                End Select
                Select Case key Mod 1000
                    Case ReservedLayerKeys.ControlWiring,
                    ReservedLayerKeys.ControlWiringDecoration,
                    ReservedLayerKeys.PowerSupplyWiring,
                    ReservedLayerKeys.PowerSupplyWiringDecoration,
                    ReservedLayerKeys.GroupControlWire,
                    ReservedLayerKeys.SystemBorder,
                    ReservedLayerKeys.FreeText_ControlWiring,
                    ReservedLayerKeys.FreeText_PowerSupplyWiring,
                    ReservedLayerKeys.Grid
                        l.Visible = False
                End Select
            End If
        Next
    End Sub


    ''' <summary>
    ''' Removes one floor from this system. Each model object tagged on a shape in that floor's
    ''' layers is dropped from its collection, then the shapes and layers are deleted, and last the
    ''' print details for this system and floor are removed. The selection is cleared first so it
    ''' holds no shape that is about to be deleted. This list has no BackGroundImage entry, so that
    ''' floor layer, if present, stays on the page.
    ''' </summary>
    Public Sub RemoveLayersByFloor(floorKey As Integer)
        _sdoPage.Selection.Clear()
        Dim layers = New Dictionary(Of ReservedLayerKeys, String)
        layers.Add(ReservedLayerKeys.RefrigerantTubing, "RefrigerantTubing")
        layers.Add(ReservedLayerKeys.ControlWiring, "ControlWiring")
        layers.Add(ReservedLayerKeys.ControlWiringDecoration, "ControlWiringOption")
        layers.Add(ReservedLayerKeys.PowerSupplyWiring, "PowerSupplyWiring")
        layers.Add(ReservedLayerKeys.PowerSupplyWiringDecoration, "PowerSupplyWiringDecoration")
        layers.Add(ReservedLayerKeys.Unit, "Unit")
        layers.Add(ReservedLayerKeys.Accessories, "Accesories")
        layers.Add(ReservedLayerKeys.TubingLength, "TubingLength")
        layers.Add(ReservedLayerKeys.UnitComment, "UnitComment")
        layers.Add(ReservedLayerKeys.JointsInforMation, "JointsInforMation")
        layers.Add(ReservedLayerKeys.LeadLine, "LeadLine")

        For Each k In layers
            Dim key = CInt(k.Key) + floorKey * 1000
            For Each sh In SdoPage.Shapes.GetLayerShapeList(key)
                ' Dispatches on the object type read from the shape's tag, and each case casts the
                ' tag to the model class of that type. Tags of any other type are ignored here,
                ' but their shapes are still deleted by RemoveAll below.
                Select Case GetObjectType(sh.Tag)
                    Case ObjectTypeKeys.室外機
                        ' An outdoor unit on the floor empties the whole OutdoorUnits collection
                        ' and clears SetOutdoorUnit, not just the one tagged object.
                        OutdoorUnits.Clear()
                        SetOutdoorUnit = Nothing
                    Case ObjectTypeKeys.室内機
                        IndoorUnits.Remove(CType(sh.Tag, IndoorUnit))
                    Case ObjectTypeKeys.配管
                        Tubes.Remove(CType(sh.Tag, Tube))
                    Case ObjectTypeKeys.分岐菅
                        Branches.Remove(CType(sh.Tag, Branch))
                    Case ObjectTypeKeys.ボールバルブ
                        BallValves.Remove(CType(sh.Tag, BallValve))
                    Case ObjectTypeKeys.エンドキャップ
                        EndCaps.Remove(CType(sh.Tag, EndCap))
                    Case ObjectTypeKeys.PageBreak
                        PageBreaks.Remove(CType(sh.Tag, PageBreak))
                    Case ObjectTypeKeys.ヘッダー
                        HeaderJoints.Remove(CType(sh.Tag, HeaderJoint))
                    Case ObjectTypeKeys.電磁弁
                        FlowSelectors.Remove(CType(sh.Tag, FlowSelector))
                    Case ObjectTypeKeys.シャットオフバルブ
                        ShutoffValves.Remove(CType(sh.Tag, ShutoffValve))
                    Case ObjectTypeKeys.立ち管
                        ' The riser is unlinked before it is removed from Risers.
                        Risers.UnlinkRiser(CType(sh.Tag, Riser), True, True)
                        Risers.RemoveRiser(CType(sh.Tag, Riser))
                    Case ObjectTypeKeys.テキスト
                        Comments.Remove(CType(sh.Tag, Comment))
                End Select
            Next
            ' Shapes are deleted only after the loop has finished reading their tags, and the
            ' layer itself goes last.
            SdoPage.Shapes.RemoveAll(key)
            SdoPage.Layers.Remove(key)
        Next

        Dim removed As Boolean
        ' Each Remove happens inside For Each over Details, so both loops are left straight away
        ' to avoid enumerating a changed collection. The outer Do then starts again from the first
        ' print item until a full pass removes nothing. Three matching details take four passes.
        Do
            removed = False
            For Each pg In Document.SystemDiagramPrintItems
                For Each d In pg.Details
                    If d.TubingSystemKey = Me.Key AndAlso d.FloorKey = floorKey Then
                        pg.Details.Remove(d)
                        removed = True
                        Exit For
                    End If
                Next
                If removed Then Exit For
            Next
        Loop While removed
    End Sub

    ''' <summary>
    ''' Reassigns every shape on the page-wide copy of each listed layer to the key returned by
    ''' ConvertToActiveFloorLayerKey, then refreshes the shape. Layers are neither created nor
    ''' removed here, so the target layer must already be on the page for the shape to land on a
    ''' known layer.
    ''' </summary>
    Public Sub MoveLayersToActiveFloor()
        Dim layers = New Dictionary(Of ReservedLayerKeys, String)
        layers.Add(ReservedLayerKeys.RefrigerantTubing, "RefrigerantTubing")
        layers.Add(ReservedLayerKeys.ControlWiring, "ControlWiring")
        layers.Add(ReservedLayerKeys.ControlWiringDecoration, "ControlWiringOption")
        layers.Add(ReservedLayerKeys.PowerSupplyWiring, "PowerSupplyWiring")
        layers.Add(ReservedLayerKeys.PowerSupplyWiringDecoration, "PowerSupplyWiringDecoration")
        layers.Add(ReservedLayerKeys.Unit, "Unit")
        layers.Add(ReservedLayerKeys.Accessories, "Accesories")
        layers.Add(ReservedLayerKeys.TubingLength, "TubingLength")
        layers.Add(ReservedLayerKeys.UnitComment, "UnitComment")
        layers.Add(ReservedLayerKeys.JointsInforMation, "JointsInforMation")
        layers.Add(ReservedLayerKeys.LeadLine, "LeadLine")

        For Each k In layers

            Dim key = CInt(k.Key)
            For Each sh In SdoPage.Shapes.GetLayerShapeList(key)
                sh.LayerKey = ConvertToActiveFloorLayerKey(sh.LayerKey)
                sh.Refresh()
            Next
        Next
    End Sub

#Region "背景画像の初期化"
    ''' <summary>
    ''' Rebuilds the paper size and grid for the given page, or for this system's own page when none
    ''' is passed.
    ''' </summary>
    Public Sub RefreshDrawArea(Optional page As SdoPage = Nothing)
        InitializeSdoPageBackGround(If(page, Me._sdoPage))
    End Sub

    ''' <summary>
    ''' Sizes the paper as 200 units per canvas block and redraws the Grid layer from scratch. With
    ''' no TubingSystem in page.Tag it uses 9 by 9 blocks, which gives 1800 by 1800. Otherwise it
    ''' uses the system's X and Y block counts, and when both are zero it uses the single
    ''' CanvasBlockCount for both axes. The old grid shapes are removed before new ones are added,
    ''' so repeated calls do not stack grids.
    ''' </summary>
    Public Shared Sub InitializeSdoPageBackGround(page As SdoPage)

        '配管系統に設定された描画枚数を読み込み
        Dim CanvasBlockCount_X As Integer = 9
        Dim CanvasBlockCount_Y As Integer = 9

        Dim line As SdoLineShape = Nothing
        Dim currentSystem As TubingSystem = Nothing
        If ((Not (page.Tag) Is Nothing)) AndAlso (TypeOf page.Tag Is TubingSystem) Then
            currentSystem = CType(page.Tag, TubingSystem)
        End If
        If Not currentSystem Is Nothing Then
            If (currentSystem.CanvasBlockCount_X = 0 And currentSystem.CanvasBlockCount_Y = 0) Then
                CanvasBlockCount_X = currentSystem.CanvasBlockCount
                CanvasBlockCount_Y = CanvasBlockCount_X
            Else
                CanvasBlockCount_X = currentSystem.CanvasBlockCount_X
                CanvasBlockCount_Y = currentSystem.CanvasBlockCount_Y
            End If

            ' A system named exactly "Central Controls" always hides the grid. Any other system
            ' follows the document's ShowGrid setting. When the document or its properties are
            ' Nothing, the grid's visibility is left unchanged.
            If currentSystem.SystemName = "Central Controls" Then
                page.Layers.Item(ReservedLayerKeys.Grid).Visible = False
            Else
                If ((Not currentSystem.Document Is Nothing) AndAlso (Not currentSystem.Document.Properties Is Nothing)) Then
                    page.Layers.Item(ReservedLayerKeys.Grid).Visible =
                        currentSystem.Document.Properties.ShowGrid

                End If
            End If
        End If

        Dim checked_PageWidth As Double = 200 * CanvasBlockCount_X
        Dim checked_PageHeight As Double = 200 * CanvasBlockCount_Y
        page.PaperMarginPixel = New Point(32, 32)
        page.PaperOriginalSize = New Size(checked_PageWidth, checked_PageHeight)
        If currentSystem IsNot Nothing Then
            ' When a system is attached, the removal goes through its Drawing object rather than
            ' straight to page.Shapes.
            currentSystem.Drawing.RemoveShapesByLayerKey(page, ReservedLayerKeys.Grid)
        Else
            page.Shapes.RemoveAll(ReservedLayerKeys.Grid)
        End If

        ' Grid shape keys start at Integer.MinValue and increase by one per line added below, the
        ' centre lines included.
        Dim shpKey As Integer = Integer.MinValue
        ' When a page-centre colour is set, two locked lines cross at the paper's middle: j = 0 is
        ' vertical at width/2 and j = 1 is horizontal at height/2. The vertical one is recorded as
        ' the system's LastGridShape.
        If Not SpgDrawingConfig.PageCenterColor = Color.Empty Then
            For j As Integer = 0 To 1
                line = CType(page.Shapes.Add(SdoShapeTypes.線分, shpKey, -1), SdoLineShape)
                If (j = 0 And Not (currentSystem Is Nothing)) Then
                    currentSystem.LastGridShape = line
                End If
                With line
                    .LayerKey = ReservedLayerKeys.Grid
                    .Closed = False
                    .LineColor = SpgDrawingConfig.PageCenterColor
                    .Vertexes.Clear()
                    If j = 0 Then
                        .Vertexes.Add(New SdoPoint(checked_PageWidth / 2, 0))
                        .Vertexes.Add(New SdoPoint(checked_PageWidth / 2, checked_PageHeight))
                    Else
                        .Vertexes.Add(New SdoPoint(0, checked_PageHeight / 2))
                        .Vertexes.Add(New SdoPoint(checked_PageWidth, checked_PageHeight / 2))
                    End If
                    .MoveLocked = True
                    .ZOrder(1)
                    .Refresh()
                End With
                shpKey = shpKey + 1
            Next
        End If
        ' Draws major lines every 200 units in GridColor (i = 0) and minor lines every 10 units in
        ' GridLightColor (i = 1); k = 0 gives vertical lines across the width and k = 1 horizontal
        ' lines down the height. Minor lines that fall on a multiple of 200 are skipped so no line
        ' is drawn twice. For 1800 units the major pass draws 10 lines per axis at 0, 200 and so
        ' on up to 1800, and the minor pass draws the other 171 of the 181 steps.
        For i As Integer = 0 To 1
            Dim vPaperSize As Integer = If(i = 0, 200, 10)

            For k As Integer = 0 To 1
                Dim vPaperSize2 As Double = If(k = 0, checked_PageWidth, checked_PageHeight)

                For d As Double = 0 To vPaperSize2 Step vPaperSize

                    If (i = 0) Or (i = 1 And d Mod 200 > 0) Then
                        line = CType(page.Shapes.Add(SdoShapeTypes.線分, shpKey, -1), SdoLineShape)
                        With line
                            .LayerKey = ReservedLayerKeys.Grid
                            .Closed = False
                            .LineColor = If(i = 0, SpgDrawingConfig.GridColor, SpgDrawingConfig.GridLightColor)
                            .Vertexes.Clear()
                            If k = 0 Then
                                .Vertexes.Add(New SdoPoint(d, 0))
                                .Vertexes.Add(New SdoPoint(d, checked_PageHeight))
                            Else
                                .Vertexes.Add(New SdoPoint(0, d))
                                .Vertexes.Add(New SdoPoint(checked_PageWidth, d))
                            End If
                            ' Every grid line is locked against moving, sent to z-order 1 and
                            ' refreshed, the same as the centre lines.
                            .MoveLocked = True
                            .ZOrder(1)
                            .Refresh()
                        End With
                        shpKey = shpKey + 1
                    End If
                Next
            Next
        Next

    End Sub
#End Region

    ''' <summary>
    ''' Returns a new SdoRoot whose scrolling, zoom, colour, font, drawing-behaviour and snap
    ''' settings are assigned from the source. The source root is only read.
    ''' </summary>
    Public Shared Function CreateSdoRoot(sourseRoot As SdoRoot) As SdoRoot
        ' AllowSnaps is read-only: the new root's own instance takes the source's flags, so
        ' changing snap flags on the new root leaves the source's flags as they were.
        Dim newRoot As SdoRoot = New SdoRoot() With {.AutoScroll = sourseRoot.AutoScroll, .MouseWheelZoomRate = sourseRoot.MouseWheelZoomRate,
                                   .EnvironmentColors = sourseRoot.EnvironmentColors, .DefaultTextFontHeight = sourseRoot.DefaultTextFontHeight,
                                   .CircleDivMaxLineLength = sourseRoot.CircleDivMaxLineLength, .CircleDivMinCount = sourseRoot.CircleDivMinCount,
                                   .IsAutoImageAction = sourseRoot.IsAutoImageAction, .IsAutoLineTipConnection = sourseRoot.IsAutoLineTipConnection,
                                   .IsGdiScreemDrawingSupported = sourseRoot.IsGdiScreemDrawingSupported, .IsKeybordActionShapeMove = sourseRoot.IsKeybordActionShapeMove,
                                   .IsOtherAppShapePaste = sourseRoot.IsOtherAppShapePaste, .IsSharedDeviceSurface = sourseRoot.IsSharedDeviceSurface,
                                   .IsSyncViewLocation = sourseRoot.IsSyncViewLocation, .PaperHeaderFont = sourseRoot.PaperHeaderFont,
                                   .PrinterHardMargins = sourseRoot.PrinterHardMargins, .RightAngleActionMode = sourseRoot.RightAngleActionMode}
        With newRoot.AllowSnaps
            .IntersectionPoint = sourseRoot.AllowSnaps.IntersectionPoint : .CornerPoint = sourseRoot.AllowSnaps.CornerPoint
            .MiddlePoint = sourseRoot.AllowSnaps.MiddlePoint : .CenterPoint = sourseRoot.AllowSnaps.CenterPoint
            .OnLinePoint = sourseRoot.AllowSnaps.OnLinePoint : .ConnectionPoint = sourseRoot.AllowSnaps.ConnectionPoint
            .GridIntersectionPoint = sourseRoot.AllowSnaps.GridIntersectionPoint : .GridOnLinePoint = sourseRoot.AllowSnaps.GridOnLinePoint
            .PolePoint = sourseRoot.AllowSnaps.PolePoint : .RightAngleAwayConnectionPoint = sourseRoot.AllowSnaps.RightAngleAwayConnectionPoint
        End With
        Return newRoot
    End Function

End Class
