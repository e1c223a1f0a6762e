' Builds the drawing elements that the CAD export adds to each page: direction end caps, copies of
' comment text with optional capacity symbols and lead lines, plain text labels, and a title frame
' around each page. The comment overload of AddText is the main path. It copies the comment's
' shape, picks a layer from the comment status, and tags the copy for later lookup. It can then
' call CreateSymbol for placeholder shapes beside the text and rebuild the lead line. Symbols and
' lead lines are recorded in _subShapeDic with the owner's pin. AddDrawingFrame measures all
' shapes already on each page, so it has to run after everything else has been added.
Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportDrawingPage


    ''' <summary>
    ''' Draws three sides of a square centred on the origin and leaves the fourth side open, then
    ''' groups and rotates them. Only size.Width is read, so the cap is always square. For example,
    ''' width 10 gives lines (-5,-5)→(-5,5)→(5,5)→(5,-5), and the side at y = -5 stays open.
    ''' </summary>
    Private Function CreateEndCapShape(page As SdoPage, size As SdoSize, direction As GlobalModule.EndCapDirectionKeys) As SdoShape
        Dim groupShape As SdoShape
        Dim shapeList As New SdoShapeList
        shapeList.Add(page.Shapes.AddLine(New SdoPoint(-1 * size.Width / 2, -1 * size.Width / 2), New SdoPoint(-1 * size.Width / 2, size.Width / 2), page.Layers.ItemOfText(EndCapLayerName).Key))
        shapeList.Add(page.Shapes.AddLine(New SdoPoint(-1 * size.Width / 2, size.Width / 2), New SdoPoint(size.Width / 2, size.Width / 2), page.Layers.ItemOfText(EndCapLayerName).Key))
        shapeList.Add(page.Shapes.AddLine(New SdoPoint(size.Width / 2, size.Width / 2), New SdoPoint(size.Width / 2, -1 * size.Width / 2), page.Layers.ItemOfText(EndCapLayerName).Key))
        For Each shape As SdoShape In shapeList
            InitializeShape(shape, EndCapLayerName)
        Next
        groupShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(EndCapLayerName).Key)
        InitializeShape(groupShape, EndCapLayerName)
        ' The down value, and any value not listed, keeps angle 0, so the unrotated shape is the
        ' down cap. Up is a half turn, and right and left are quarter turns in opposite
        ' directions.
        Select Case direction
            Case GlobalModule.EndCapDirectionKeys.up
                groupShape.Angle = 180
            Case GlobalModule.EndCapDirectionKeys.right
                groupShape.Angle = 90
            Case GlobalModule.EndCapDirectionKeys.left
                groupShape.Angle = -90
            Case GlobalModule.EndCapDirectionKeys.down
        End Select
        groupShape.Refresh()
        Return groupShape
    End Function

    ''' <summary>
    ''' Copies the comment's text shape onto the page and returns the topmost shape of the copy.
    ''' That shape is the one the lead line is ordered behind.
    ''' </summary>
    Private Function AddText(page As SdoPage, comment As Comment) As SdoShape
        Dim topShape As SdoShape = Nothing
        Dim shapes As SdoShapeCollection = page.Shapes
        Dim commentShape As SdoTextShape = comment.Shape
        Dim copiedShapes As SdoShapeList
        Dim layerName As String
        Dim pinY As Double
        Dim unitCommentKey As TubingSystemDrawing.UnitCommentKeys
        Dim layers As List(Of SdoLayer) = Nothing
        copiedShapes = shapes.AddShapeCopy(commentShape, Nothing, layers, True)
        layerName = ""
        ' After the loop, pinY holds the pin Y of the last copied shape, and the symbol search
        ' below matches against it. If the copy produced no shapes, pinY stays at MinValue and
        ' topShape stays Nothing.
        pinY = Double.MinValue
        unitCommentKey = TubingSystemDrawing.UnitCommentKeys.BasicComment
        ' Capacity and heating texts get their own layers. Normal status and unlisted statuses
        ' share one rule: text owned by a Tube goes on the pipe-diameter layer, and all other text
        ' goes on the model layer.
        Select Case comment.Status
            Case CommentStatusKeys.Normal
                If TypeOf comment.OwnerObject Is Tube Then
                    layerName = PipeDiametersLayerName
                Else
                    layerName = ModelLayerName
                End If
            Case CommentStatusKeys.OU_DrawingNo, CommentStatusKeys.OU_Comment, CommentStatusKeys.OU_ModelNumber,
                 CommentStatusKeys.OU_Kw, CommentStatusKeys.OU_RequiredKw, CommentStatusKeys.OU_CorrectedKw,
                 CommentStatusKeys.IU_DrawingNo, CommentStatusKeys.IU_Comment, CommentStatusKeys.IU_ModelNumber,
                 CommentStatusKeys.IU_Kw, CommentStatusKeys.IU_RequiredKw, CommentStatusKeys.IU_CapabilityKw,
                 CommentStatusKeys.IU_CorrectedKw
                layerName = ModelLayerName
            Case CommentStatusKeys.OU_CoolCapacity, CommentStatusKeys.OU_RequiredCooling, CommentStatusKeys.OU_CorrectedCooling,
                 CommentStatusKeys.OU_CoolingOnly, CommentStatusKeys.IU_CoolCapacity, CommentStatusKeys.IU_RequiredCooling,
                 CommentStatusKeys.IU_CapabilityCooling, CommentStatusKeys.IU_CorrectedCooling, CommentStatusKeys.IU_CoolingOnly,
                 CommentStatusKeys.IU_SensCapacity, CommentStatusKeys.IU_RequiredSensible, CommentStatusKeys.IU_CapabilitySensible,
                 CommentStatusKeys.IU_CorrectedSensible
                layerName = CoolingLayerName
            Case CommentStatusKeys.OU_HeatCapacity, CommentStatusKeys.OU_RequiredHeating, CommentStatusKeys.OU_CorrectedHeating,
                 CommentStatusKeys.IU_HeatCapacity, CommentStatusKeys.IU_RequiredHeating, CommentStatusKeys.IU_CapabilityHeating,
                 CommentStatusKeys.IU_CorrectedHeating, CommentStatusKeys.IU_PressureLost
                layerName = HeatingLayerName
            Case CommentStatusKeys.IU_RoomName
                layerName = RoomNameLayerName
            Case CommentStatusKeys.LDIF_RoomName
                layerName = RoomNameLayerName
            Case CommentStatusKeys.JointsNumber
                layerName = BranchLayerName
            Case Else
                If TypeOf comment.OwnerObject Is Tube Then
                    layerName = PipeDiametersLayerName
                Else
                    layerName = ModelLayerName
                End If
        End Select
        ' Only rated, corrected, required and capability texts get a symbol key; every other
        ' status keeps BasicComment.
        If comment.Status = CommentStatusKeys.OU_Kw OrElse comment.Status = CommentStatusKeys.IU_Kw Then
            unitCommentKey = TubingSystemDrawing.UnitCommentKeys.RatedCapacity
        ElseIf comment.Status = CommentStatusKeys.OU_CorrectedKw OrElse comment.Status = CommentStatusKeys.IU_CorrectedKw Then
            unitCommentKey = TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity
        ElseIf comment.Status = CommentStatusKeys.OU_RequiredKw OrElse comment.Status = CommentStatusKeys.IU_RequiredKw Then
            unitCommentKey = TubingSystemDrawing.UnitCommentKeys.RequiredCapacity
        ElseIf comment.Status = CommentStatusKeys.IU_CapabilityKw Then
            unitCommentKey = TubingSystemDrawing.UnitCommentKeys.Capabilities
        End If
        Dim copiedText As SdoTextShape
        Dim lastIndex As Integer
        For Each shape As SdoShape In copiedShapes
            InitializeShape(shape, layerName)
            If TypeOf shape Is SdoTextShape Then
                copiedText = DirectCast(shape, SdoTextShape)
                ' Removes one trailing CRLF. For "12kW" & vbCrLf (length 6), LastIndexOf returns 4
                ' = 6 - 2, so the text becomes "12kW". A CRLF in the middle of the text is kept.
                lastIndex = copiedText.Text.LastIndexOf(vbCrLf)
                If lastIndex >= 0 AndAlso lastIndex = copiedText.Text.Length - 2 Then
                    copiedText.Text = copiedText.Text.Substring(0, lastIndex)
                End If
            End If
            shape.FillDraw = False
            shape.Refresh()
            ' topShape is overwritten on each pass, so the last copied shape's TopMost is the one
            ' that is tagged and returned.
            topShape = shape.TopMost()
            pinY = shape.Pin.Y
            If comment.OwnerObject IsNot Nothing Then
                ' A Tube label with no lead line and no drawer line is tagged with the tube's
                ' shape only if the tube's pin X is at or left of the text's pin X. Otherwise the
                ' label is tagged with itself, just like ownerless comments.
                If TypeOf comment.OwnerObject Is Tube AndAlso comment.LeadLine Is Nothing AndAlso Not comment.Shape.TextDrawerLineDraw Then
                    If comment.OwnerObject.shape.Pin.X <= topShape.Pin.X Then
                        topShape.Tag = comment.OwnerObject.Shape
                    Else
                        topShape.Tag = topShape
                    End If
                Else
                    topShape.Tag = comment.OwnerObject.Shape
                End If
            Else
                topShape.Tag = topShape
            End If
        Next
        Dim isRoom As Boolean
        Dim indoorUnit As IndoorUnit
        Dim symbolSize As SdoSize
        Dim symbolShape As SdoShape
        Dim ownerShape As SdoShape
        Dim points As SdoPointCollection
        Dim leadLine As SdoShape
        ' A zero key skips symbol creation entirely.
        If unitCommentKey <> 0 Then
            isRoom = False
            indoorUnit = TryCast(comment.OwnerObject, IndoorUnit)
            If indoorUnit IsNot Nothing Then
                isRoom = indoorUnit.Room IsNot Nothing
            End If
            ' Searches the original comment's sibling shapes for type-61 shapes at the same pin
            ' height as the copied text. Each one found gets a symbol placed at its pin.
            If comment.Shape.ParentShape IsNot Nothing Then
                For Each childShape As SdoShape In comment.Shape.ParentShape.GetAllChildShapeList()
                    If childShape.ShapeType = CType(61, SdoShapeTypes) AndAlso SdoPoint.IdenticalPointValue(childShape.Pin.Y, pinY) Then
                        ' The symbol is 2 units smaller than the placeholder in each direction,
                        ' then shifted by (2, -2). For example, a 20×12 placeholder gives an 18×10
                        ' symbol, and its circle radius is 9.
                        symbolSize = childShape.RectRegion.ToSize()
                        symbolSize.Width -= 2
                        symbolSize.Height -= 2
                        symbolShape = CreateSymbol(page, unitCommentKey, isRoom, symbolSize, layerName)
                        symbolShape.PinType = childShape.PinType
                        symbolShape.Pin = childShape.Pin
                        symbolShape.MoveOffset(2, -2)
                        symbolShape.Tag = comment.OwnerObject
                        symbolShape.Refresh()
                        ' This step reads comment.OwnerObject.Shape, so a comment that produces a
                        ' symbol must have an owner.
                        _subShapeDic.Add(symbolShape, CType(comment.OwnerObject.Shape.Pin, SdoPoint))
                    End If
                Next
            End If
        End If
        ' The lead line is rebuilt as a straight line between the first and last points. Those
        ' points are read only after ProcessPointList has worked on the list, using the owner's
        ' exported shape (Nothing if the owner is not in _sysShapeDic) and the copied text.
        If comment.LeadLine IsNot Nothing Then
            ownerShape = Nothing
            If _sysShapeDic.ContainsKey(CType(comment.OwnerObject, ISystemObject)) Then
                ownerShape = _sysShapeDic(CType(comment.OwnerObject, ISystemObject))
            End If
            points = New SdoPointCollection(comment.LeadLine.Vertexes)
            ProcessPointList(ownerShape, topShape, points)
            leadLine = page.Shapes.AddLine(points.Item(0), points.Item(points.Count - 1), page.Layers.ItemOfText(layerName).Key)
            leadLine.ImportAttr(comment.LeadLine)
            ' The layer is set again after ImportAttr, so the line stays on the comment's layer
            ' whatever attributes are imported.
            leadLine.LayerKey = page.Layers.ItemOfText(layerName).Key
            ' Placing the line behind the text keeps it from drawing over the label.
            page.Shapes.SetOrderBack(leadLine, topShape)
            leadLine.Tag = comment.OwnerObject
            leadLine.Refresh()
            _subShapeDic.Add(leadLine, CType(comment.OwnerObject.Shape.Pin, SdoPoint))
        End If
        Return topShape
    End Function

    ''' <summary>
    ''' Adds a single text label at pt with the given pin type. The font height is 15 scaled and
    ''' converted with CInt, which rounds halves to even. For example, scale 1.5 gives 22.5, which
    ''' becomes 22.
    ''' </summary>
    Private Function AddText(page As SdoPage, text As String, layerKey As String, pt As SdoPoint, pintype As SdoShapePinTypes, Optional scale As Double = 1) As Object
        Dim textShape As SdoTextShape = page.Shapes.AddText(pt, text, -1)
        Dim fontHeight As Integer = CInt(15 * scale)
        InitializeShape(textShape, layerKey)
        textShape.PinType = pintype
        textShape.TextFontName = _textFontName
        textShape.TextFontHeight = fontHeight
        textShape.Refresh()
        Return textShape
    End Function

    ''' <summary>
    ''' Builds the capacity symbol for AddText. The outline is a rectangle only for a corrected
    ''' capacity in a room; otherwise it is a circle of radius Width/2. Each key then adds its own
    ''' marks inside the outline before everything is grouped.
    ''' </summary>
    Private Function CreateSymbol(page As SdoPage, unitCommentKey As TubingSystemDrawing.UnitCommentKeys, isRoom As Boolean, size As SdoSize, layerName As String) As SdoShape
        Dim groupShape As SdoShape = Nothing
        Dim shapeList As New SdoShapeList
        Dim outlineShape As SdoShape = Nothing
        If isRoom AndAlso unitCommentKey = TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity Then
            outlineShape = page.Shapes.AddRectangle(New SdoPoint(-size.Width / 2, -size.Height / 2), New SdoPoint(size.Width / 2, size.Height / 2), page.Layers.ItemOfText(layerName).Key)
        Else
            outlineShape = page.Shapes.AddCircle(New SdoPoint(0, 0), size.Width / 2, page.Layers.ItemOfText(layerName).Key)
        End If
        InitializeShape(outlineShape, layerName)
        Select Case unitCommentKey
            Case TubingSystemDrawing.UnitCommentKeys.RatedCapacity
                shapeList.Add(outlineShape)
                groupShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(layerName).Key)
                groupShape.Refresh()
            Case TubingSystemDrawing.UnitCommentKeys.RequiredCapacity
                ' Draws a chevron pointing toward +X, inset 2 units from the outline. For an 18×18
                ' size, its vertices are (-2,7), (7,0) and (-2,-7).
                Dim arrowShape As SdoPolylineShape = page.Shapes.AddPolyline(page.Layers.ItemOfText(layerName).Key)
                arrowShape.Vertexes.Add(New SdoPoint(-2, size.Height / 2 - 2))
                arrowShape.Vertexes.Add(New SdoPoint(size.Width / 2 - 2, 0))
                arrowShape.Vertexes.Add(New SdoPoint(-2, -size.Height / 2 + 2))
                arrowShape.Refresh()
                InitializeShape(arrowShape, layerName)
                shapeList.Add(outlineShape)
                shapeList.Add(arrowShape)
                groupShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(layerName).Key)
                groupShape.Refresh()
            Case TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity
                ' Draws two 4-unit horizontal bars at y = ±2, forming an equals-style mark that
                ' does not depend on the symbol size.
                Dim upperLine As SdoLineShape = page.Shapes.AddLine(New SdoPoint(-2, 2), New SdoPoint(2, 2), page.Layers.ItemOfText(layerName).Key)
                InitializeShape(upperLine, layerName)
                Dim lowerLine As SdoLineShape = page.Shapes.AddLine(New SdoPoint(-2, -2), New SdoPoint(2, -2), page.Layers.ItemOfText(layerName).Key)
                InitializeShape(lowerLine, layerName)
                shapeList.Add(outlineShape)
                shapeList.Add(upperLine)
                shapeList.Add(lowerLine)
                groupShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(layerName).Key)
                groupShape.Refresh()
            Case TubingSystemDrawing.UnitCommentKeys.Capabilities
                ' The inner circle is 3 units inside the outline. For width 18, the radii are 9
                ' and 6.
                Dim innerCircle As SdoShape = page.Shapes.AddCircle(New SdoPoint(0, 0), size.Width / 2 - 3, page.Layers.ItemOfText(layerName).Key)
                InitializeShape(innerCircle, layerName)
                shapeList.Add(outlineShape)
                shapeList.Add(innerCircle)
                groupShape = page.Shapes.AddGroup(shapeList, page.Layers.ItemOfText(layerName).Key)
                groupShape.Refresh()
        End Select
        InitializeShape(groupShape, layerName)
        Return groupShape
    End Function

    ''' <summary>
    ''' Sets line style for frame shapes. The default is a 0.5 line. When isRed is set, the line
    ''' width is 8 and ConstantWidth is 5. Per-print line widths are cleared and the layer is
    ''' assigned.
    ''' </summary>
    Private Shared Sub InitializeFrameWorkShape(shape As SdoShape, layerKey As Integer, Optional isRed As Boolean = False)
        If Not isRed Then
            shape.LineWidth = 0.5F
        Else
            shape.LineWidth = 8.0F
            shape.ConstantWidth = 5
        End If
        shape.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        shape.LinePrintWidth.Items.Clear()
        shape.LayerKey = layerKey
        shape.Refresh()
    End Sub

    ''' <summary>
    ''' Frames every page in _sdoPageList. Page numbers are consecutive and start at _pageCount. The
    ''' frame is placed at the origin.
    ''' </summary>
    Private Sub AddDrawingFrame()
        Dim pageNo As Integer = _pageCount
        For Each drawingPage As SdoPage In _sdoPageList
            drawingPage.Shapes.RefreshAll()
            Dim rangeRect As SdoRectRegion = drawingPage.Shapes.GetAllRangeRect()
            ' Moves the content so its (X1, Y1) corner lands at (50, 250). This leaves a 50 margin
            ' on each side and a 200 band for the title area. For example, X1 = 120 and Y1 = -30
            ' give an offset of (-70, 280).
            drawingPage.Shapes.MoveOffset(-1 * rangeRect.X1 + 50, -1 * rangeRect.Y1 + 200 + 50)
            Dim origin As New SdoPoint(0, 0)
            ' The frame is the content plus margins: width + 100 and height + 300. For example, a
            ' 400×150 range gives a 500×450 frame. If either size is below 200, that size is
            ' replaced with 800, so nearly empty pages still get a usable frame.
            Dim frameWidth As Double = rangeRect.Width + 100
            Dim frameHeight As Double = rangeRect.Height + 100 + 200
            If frameWidth < 200 Then
                frameWidth = 800
            End If
            If frameHeight < 200 Then
                frameHeight = 800
            End If
            Dim systemName As String = ""
            systemName = _systemItem.Text
            Dim pageFloor As Floor = Nothing
            ' The page Tag supplies the floor when it is a Floor; otherwise the frame gets
            ' Nothing.
            If drawingPage.Tag IsNot Nothing Then
                pageFloor = TryCast(drawingPage.Tag, Floor)
            End If
            CadDataExportPage.AddDrawingFrame(drawingPage, drawingPage.Layers.ItemOfText(FrameLayerName).Key, drawingPage.Layers.ItemOfText(Frame2LayerName).Key, origin, frameWidth, frameHeight, _systemItem.Document, systemName, 0, pageNo, MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0002F0045"), pageFloor)
            pageNo += 1
        Next
    End Sub

End Class
