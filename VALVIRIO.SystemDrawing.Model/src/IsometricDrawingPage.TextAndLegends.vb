' Builds the text and legend content of an isometric drawing in a Teigha drawing database: comment
' labels for units, a leak-detector mark, a legend table and a system detail table. Labels and
' marks are built once as named blocks in the block table, and each call then appends a block
' reference to the given block table record, so one name always shows the same content. The legend
' and detail builders write rows top-down from a running row position and store the measured size
' in shared fields (_legendWidth, _legendHeight, _systemDetailWidth, _systemDetailHeight).
' AddLegendImage sizes its bitmap from _legendWidth, which AddLegend sets, so that field must
' already hold the legend width. _isOutput switches between output mode and on-screen mode, which
' changes colours, background faces and whether marks are text or images.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Imports Teigha.Colors
Imports TD = Teigha.Runtime
Imports TG = Teigha.Geometry
Imports TR = Teigha.Runtime
Imports TDB = Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.GraphicsInterface
Imports Teigha.Runtime
Imports MultiLanguageUtility

Partial Public Class IsometricDrawingPage
    Implements IDisposable
    ''' <summary>
    ''' X offset of the model-name column in legend rows, scaled by font height / 7; with a font
    ''' height of 7 model names start at 20 units, with 14 at 40.
    ''' </summary>
    Private Const _branchSize As Single = 20

#Region "レジェンド"

#Region "テキストスタイル"
    '印刷時の設定データ
#End Region

#Region "レジェンドリスト"
#End Region

#End Region

    ''' <summary>
    ''' Returns the id of a block reference to a label block named name, inserted into btrId so the
    ''' label is centred horizontally on location.X at Z = elevation + locationHeight. The block
    ''' holds one MText built from the comments, capacity marks beside chosen lines and a white
    ''' backing rectangle. When a block with that name already exists, comments and item are not
    ''' read and the first-built content is reused.
    ''' </summary>
    Private Function AddTextEntity(btrId As ObjectId, location As Point3d, elevation As Decimal, locationHeight As Decimal, comments As List(Of Comment), name As String, item As ISystemObject) As ObjectId
        Dim entityId As ObjectId = Nothing
        Using btr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using pDb As Database = btr.Database
                Dim insertPoint As Point3d = Nothing
                Using bt As BlockTable = CType(pDb.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                    Dim blockId As ObjectId
                    ' The block is built only on the first call for a name, so callers must give
                    ' different names to labels with different text.
                    If Not bt.Has(name) Then
                        Using newBtr As New BlockTableRecord
                            Dim height As Double = 0
                            Dim width As Double = 0
                            newBtr.Name = name
                            blockId = bt.Add(newBtr)
                            Using mText As New MText
                                mText.SetDatabaseDefaults(pDb)
                                newBtr.AppendEntity(mText)
                                mText.Attachment = AttachmentPoint.BottomLeft
                                mText.TextStyleId = _textStyleId
                                mText.SetLayerId(_ouIuModelTextLayerId, True)
                                mText.TextHeight = _defaultTextFontHeight
                                ' The text starts one font height to the right, leaving a column
                                ' at x = 0 for the marks drawn by CreateMark.
                                mText.Location = New Point3d(_defaultTextFontHeight, 0, 0)
                                Dim hasRatedCapacity As Boolean = False
                                Dim hasRequiredCapacity As Boolean = False
                                Dim hasCorrectedCapacity As Boolean = False
                                Dim hasCapabilities As Boolean = False
                                Dim hasRoom As Boolean = False
                                Dim indoorUnitItem As IndoorUnit = TryCast(item, IndoorUnit)
                                If indoorUnitItem IsNot Nothing Then
                                    hasRoom = indoorUnitItem.Room IsNot Nothing
                                End If
                                ' previousY is 0 here, but the first comment always takes the
                                ' empty-contents branch, so this start value is never compared.
                                Dim previousY As Decimal = Nothing
                                Dim ratedCapacityLine As Integer = 0
                                Dim requiredCapacityLine As Integer = 0
                                Dim correctedCapacityLine As Integer = 0
                                Dim capabilitiesLine As Integer = 0
                                Dim lineCount As Integer = 0
                                Dim textWidth As Double
                                Dim margin As Double
                                Dim points As List(Of Point3d)
                                For Each commentItem As Comment In comments
                                    Dim shape As Belnedex.DrawingObjects.SdoTextShape = commentItem.Shape
                                    Dim textColor As System.Drawing.Color = shape.TextColor
                                    ' In output mode only pure black text is replaced by
                                    ' _textColor; any other colour is kept.
                                    If _isOutput Then
                                        If textColor.ToArgb = System.Drawing.Color.Black.ToArgb Then
                                            textColor = _textColor
                                        End If
                                    End If
                                    ' Each fragment carries its own inline MText colour code built
                                    ' from the ACI index of its colour, so one MText can mix
                                    ' colours.
                                    Dim colorIndex As Integer = Teigha.Colors.Color.FromColor(textColor).ColorIndex
                                    Dim text As String = MText.ColorChange & CStr(colorIndex) & ";" & shape.Text
                                    If mText.Contents.Length = 0 Then
                                        mText.Contents = text
                                        lineCount += 1
                                    Else
                                        ' Only consecutive comments are compared: a comment with
                                        ' the same pin Y as the one before joins that line after a
                                        ' space, any other Y starts a new line. Two comments at
                                        ' the same Y with another between them therefore land on
                                        ' separate lines.
                                        If previousY <> CDec(shape.Pin.Y) Then
                                            mText.Contents &= Environment.NewLine & text
                                            lineCount += 1
                                            ' A capacity category is recorded only when its
                                            ' comment starts a new line, so a capacity on the
                                            ' first line or on a line joined by Y is not marked.
                                            ' If several comments of one category start lines, the
                                            ' last line number wins.
                                            If commentItem.Status = CommentStatusKeys.OU_CoolCapacity OrElse
                                                commentItem.Status = CommentStatusKeys.OU_HeatCapacity OrElse
                                                commentItem.Status = CommentStatusKeys.IU_CoolCapacity OrElse
                                                commentItem.Status = CommentStatusKeys.IU_SensCapacity OrElse
                                                commentItem.Status = CommentStatusKeys.IU_HeatCapacity Then
                                                ratedCapacityLine = lineCount
                                                hasRatedCapacity = True
                                            ElseIf commentItem.Status = CommentStatusKeys.OU_RequiredCooling OrElse
                                                commentItem.Status = CommentStatusKeys.OU_RequiredHeating OrElse
                                                commentItem.Status = CommentStatusKeys.IU_RequiredCooling OrElse
                                                commentItem.Status = CommentStatusKeys.IU_RequiredSensible OrElse
                                                commentItem.Status = CommentStatusKeys.IU_RequiredHeating Then
                                                requiredCapacityLine = lineCount
                                                hasRequiredCapacity = True
                                            ElseIf commentItem.Status = CommentStatusKeys.OU_CorrectedCooling OrElse
                                                commentItem.Status = CommentStatusKeys.OU_CorrectedHeating OrElse
                                                commentItem.Status = CommentStatusKeys.IU_CorrectedCooling OrElse
                                                commentItem.Status = CommentStatusKeys.IU_CorrectedSensible OrElse
                                                commentItem.Status = CommentStatusKeys.IU_CorrectedHeating Then
                                                correctedCapacityLine = lineCount
                                                hasCorrectedCapacity = True
                                            ElseIf commentItem.Status = CommentStatusKeys.IU_CapabilityCooling OrElse
                                                commentItem.Status = CommentStatusKeys.IU_CapabilitySensible OrElse
                                                commentItem.Status = CommentStatusKeys.IU_CapabilityHeating Then
                                                capabilitiesLine = lineCount
                                                hasCapabilities = True
                                            End If
                                        Else
                                            mText.Contents &= " " & text
                                        End If
                                    End If
                                    previousY = CDec(shape.Pin.Y)
                                Next
                                If hasRatedCapacity Then
                                    CreateMark(blockId, New Point3d(0, (lineCount - ratedCapacityLine) * _defaultTextFontHeight * 1.7 + _defaultTextFontHeight / 2.0F, 0), _defaultTextFontHeight, _ouIuModelTextLayerId, TubingSystemDrawing.UnitCommentKeys.RatedCapacity, hasRoom)
                                End If
                                If hasRequiredCapacity Then
                                    CreateMark(blockId, New Point3d(0, (lineCount - requiredCapacityLine) * _defaultTextFontHeight * 1.7 + _defaultTextFontHeight / 2.0F, 0), _defaultTextFontHeight, _ouIuModelTextLayerId, TubingSystemDrawing.UnitCommentKeys.RequiredCapacity, hasRoom)
                                End If
                                If hasCorrectedCapacity Then
                                    CreateMark(blockId, New Point3d(0, (lineCount - correctedCapacityLine) * _defaultTextFontHeight * 1.7 + _defaultTextFontHeight / 2.0F, 0), _defaultTextFontHeight, _ouIuModelTextLayerId, TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity, hasRoom)
                                End If
                                If hasCapabilities Then
                                    CreateMark(blockId, New Point3d(0, (lineCount - capabilitiesLine) * _defaultTextFontHeight * 1.7 + _defaultTextFontHeight / 2.0F, 0), _defaultTextFontHeight, _ouIuModelTextLayerId, TubingSystemDrawing.UnitCommentKeys.Capabilities, hasRoom)
                                End If
                                ' The width includes the one-font-height left offset; moving the
                                ' insertion point left by half of it centres the whole block on
                                ' location.X.
                                textWidth = mText.ActualWidth + _defaultTextFontHeight
                                insertPoint = New Point3d(location.X - textWidth / 2, location.Y, CDbl(elevation + locationHeight))
                                height = mText.ActualHeight
                                width = mText.ActualWidth + _defaultTextFontHeight
                                ' The backing rectangle reaches 5 units past the text on every
                                ' side and lies at Z = -1 so it stays behind the text and marks.
                                margin = 5
                                points = New List(Of Point3d)
                                points.Add(New Point3d(-margin, -margin, -1))
                                points.Add(New Point3d(-margin, height + margin, -1))
                                points.Add(New Point3d(width + margin, height + margin, -1))
                                points.Add(New Point3d(width + margin, -margin, -1))
                                AddPolyFaceMesh(pDb, newBtr, points, _backGroundTextLayerId, _whiteBackColor)
                            End Using
                        End Using
                    Else
                        ' For a reused block the insertion point is computed from the first MText
                        ' in it with the same centring formula; if it holds no MText, insertPoint
                        ' stays at its default value.
                        blockId = bt(name)
                        Using existingBtr As BlockTableRecord = CType(blockId.GetObject(OpenMode.ForRead), BlockTableRecord)
                            For Each entId As ObjectId In existingBtr
                                Using existingObj As DBObject = entId.GetObject(OpenMode.ForRead)
                                    Dim existingText As MText = TryCast(existingObj, MText)
                                    If existingText IsNot Nothing Then
                                        insertPoint = New Point3d(location.X - (existingText.ActualWidth + _defaultTextFontHeight) / 2, location.Y, CDbl(elevation + locationHeight))
                                        Exit For
                                    End If
                                End Using
                            Next
                        End Using
                    End If
                    ' The reference is created against btrId, appended there, and then pointed at
                    ' the label block, so the label block is what gets drawn.
                    Using br As New BlockReference(insertPoint, btrId)
                        br.SetDatabaseDefaults(pDb)
                        entityId = btr.AppendEntity(br)
                        br.BlockTableRecord = blockId
                        br.SetLayerId(_ouIuModelTextLayerId, True)
                    End Using
                End Using
            End Using
        End Using
        Return entityId
    End Function

    ''' <summary>
    ''' Returns the id of a reference to a block named name, holding a circle and the letter L
    ''' centred on the block origin, inserted at location. The block is built on the first call for
    ''' the name and reused afterwards. In output mode the letter is an MText; on screen it is a
    ''' rendered image.
    ''' </summary>
    Private Function AddMarkLeakDetector(btrId As ObjectId, location As Point3d, name As String) As ObjectId
        Dim blockId As ObjectId = Nothing
        Dim markId As ObjectId = Nothing
        ' The circle diameter is one unit less than the legend mark font height, so the circle
        ' radius is half of that.
        Dim markSize As Double = _defaultLegendMarkTextFontHeight - 1.0F
        Dim markText As String = "L"
        Using btr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using pDb As Database = btr.Database
                Using bt As BlockTable = CType(pDb.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)
                    If bt.Has(name) Then
                        blockId = bt(name)
                    End If
                    ' blockId is still null only when the name was not found, which is the only
                    ' case that builds the block.
                    If blockId.IsNull Then
                        Using newBtr As New BlockTableRecord
                            Dim origin As New Point3d(0, 0, 0)
                            newBtr.Name = name
                            blockId = bt.Add(newBtr)
                            Dim foreColor As System.Drawing.Color = _textColor
                            Dim backColor As System.Drawing.Color = System.Drawing.Color.White
                            Dim hasBackColor As Boolean = False
                            If Not _isOutput Then
                                ' On screen AddCircle is passed black, the fill flag set and white
                                ' as the extra colour; in output mode it is passed white with the
                                ' flag cleared and no extra colour.
                                AddCircle(blockId, origin, markSize / 2, _ouIuModelMarkLayerId, System.Drawing.Color.Black, True, System.Drawing.Color.White)
                                backColor = System.Drawing.Color.White
                                hasBackColor = True
                            Else
                                AddCircle(blockId, origin, markSize / 2, _ouIuModelMarkLayerId, System.Drawing.Color.White, False, Nothing)
                                backColor = System.Drawing.Color.White
                                hasBackColor = True
                            End If
                            Dim textPoint As Point3d
                            If _isOutput Then
                                ' The letter is raised 0.1 in Z so it draws above the circle; its
                                ' font is 4 units smaller than the legend mark height, centred by
                                ' the CenterMiddle pin.
                                textPoint = New Point3d(origin.X, origin.Y, origin.Z + 0.1)
                                AddMText(blockId, textPoint, markText, _defaultLegendMarkTextFontHeight - 4.0F, foreColor, _legendMarkStyleId, _ouIuModelMarkLayerId, 0, Belnedex.DrawingObjects.SdoShapePinTypes.CenterMiddle)
                            Else
                                Dim imageSize As Double = markSize
                                ' The image's lower-left corner is moved by half its size so the
                                ' square image is centred on the origin, like the circle.
                                Dim imagePoint As New Point3d(origin.X - imageSize / 2, origin.Y - imageSize / 2, origin.Z + 0.1)
                                ' CreateImageText returns the path of the rendered letter image,
                                ' which AddImage then places as a square of the mark size.
                                Dim imagePath As String = CreateImageText(markText, name, _defaultLegendMarkTextFontHeight, 10, 10, System.Drawing.Color.Black, backColor, hasBackColor, False)
                                AddImage(blockId, imagePoint, imagePath, name, imageSize, imageSize, _ouIuModelMarkLayerId)
                            End If
                        End Using
                    End If
                    Using br As New BlockReference(location, btrId)
                        br.SetDatabaseDefaults(pDb)
                        markId = btr.AppendEntity(br)
                        br.BlockTableRecord = blockId
                        br.SetLayerId(_ouIuModelMarkLayerId, True)
                    End Using
                End Using
            End Using
        End Using
        Return markId
    End Function

    ''' <summary>
    ''' Writes the legend as MText rows into btrId, in the order branch legends, component legends,
    ''' pipe-diameter legends, then draws a frame around them and, on screen, a white backing face.
    ''' It stores the frame size in _legendWidth and _legendHeight.
    ''' </summary>
    Private Function AddLegend(btrId As ObjectId) As ObjectId
        Dim legendId As ObjectId = Nothing
        Using btr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using pDb As Database = btr.Database
                ' When all three dictionaries are empty nothing is drawn and the legend size
                ' fields keep their previous values.
                If _branchLegends.Count > 0 OrElse _componentLegends.Count > 0 OrElse _pipeDiameterLegends.Count > 0 Then
                    ' rowPosition grows downward: rows are placed at negative Y, the first 3 units
                    ' below the top, and each row advances by its returned height plus 5.
                    Dim rowPosition As Double = 3
                    Dim points As List(Of Point3d)
                    For Each legend As KeyValuePair(Of String, LegendItem) In _branchLegends
                        rowPosition += AddLegendsItemRow(pDb, btr, legend.Value, -1 * rowPosition)
                        rowPosition += 5
                    Next
                    For Each legend As KeyValuePair(Of String, LegendItem) In _componentLegends
                        rowPosition += AddLegendsItemRow(pDb, btr, legend.Value, -1 * rowPosition)
                        rowPosition += 5
                    Next
                    For Each legend As KeyValuePair(Of String, LegendItem) In _pipeDiameterLegends
                        rowPosition += AddLegendsItemRow(pDb, btr, legend.Value, -1 * rowPosition)
                        rowPosition += 5
                    Next
                    ' The width is taken from the bounds of everything in the block record, plus
                    ' 10 units of padding; the height is the final row position.
                    _legendWidth = CInt(btr.Bounds.Value.MaxPoint.X - btr.Bounds.Value.MinPoint.X + 10)
                    _legendHeight = CInt(rowPosition)
                    ' Five points with the first repeated close the frame from (0, 0) down to
                    ' (width, -height).
                    points = New List(Of Point3d)
                    points.Add(New Point3d(0, 0, 0))
                    points.Add(New Point3d(0, -1 * _legendHeight, 0))
                    points.Add(New Point3d(_legendWidth, -1 * _legendHeight, 0))
                    points.Add(New Point3d(_legendWidth, 0, 0))
                    points.Add(New Point3d(0, 0, 0))
                    Add3dPolyline(btrId, points, _legendLayerId, _textColor)
                    ' The white backing face is added only on screen, at Z = -1 so the rows draw
                    ' over it.
                    If Not _isOutput Then
                        points = New List(Of Point3d)
                        points.Add(New Point3d(0, 0, -1))
                        points.Add(New Point3d(0, -1 * _legendHeight, -1))
                        points.Add(New Point3d(_legendWidth, -1 * _legendHeight, -1))
                        points.Add(New Point3d(_legendWidth, 0, -1))
                        AddPolyFaceMesh(pDb, btr, points, _legendLayerId, _whiteBackColor)
                    End If
                End If
            End Using
        End Using
        Return legendId
    End Function

    ''' <summary>
    ''' Draws one legend row at Y = rowHeight (the row's top, since all texts attach top-left) in
    ''' three columns: mark, model name and count. Column X positions scale with font height / 7,
    ''' giving 3, 20 and 130 at height 7 and 6, 40 and 260 at height 14. Only the model name's
    ''' height is returned, and the caller uses it as the row advance.
    ''' </summary>
    Private Function AddLegendsItemRow(pDb As Database, newBtr As BlockTableRecord, item As LegendItem, rowHeight As Double) As Double
        Dim height As Double = 0
        Dim markX As Double = 3.0F * (_defaultLegendAndSystemDetailTextFontHeight / 7.0F)
        Dim modelNameX As Double = _branchSize * (_defaultLegendAndSystemDetailTextFontHeight / 7.0F)
        Dim countX As Double = 130.0F * (_defaultLegendAndSystemDetailTextFontHeight / 7.0F)
        Using markText As New MText
            markText.SetDatabaseDefaults(pDb)
            newBtr.AppendEntity(markText)
            markText.Attachment = AttachmentPoint.TopLeft
            markText.TextStyleId = _legendTextStyleId
            markText.SetLayerId(_legendLayerId, True)
            markText.TextHeight = _defaultLegendAndSystemDetailTextFontHeight
            markText.Location = New Point3d(markX, rowHeight, 0)
            markText.Contents = item.Mark
            markText.Color = Teigha.Colors.Color.FromColor(_textColor)
        End Using
        Using modelNameText As New MText
            modelNameText.SetDatabaseDefaults(pDb)
            newBtr.AppendEntity(modelNameText)
            modelNameText.Attachment = AttachmentPoint.TopLeft
            modelNameText.TextStyleId = _legendTextStyleId
            modelNameText.SetLayerId(_legendLayerId, True)
            modelNameText.TextHeight = _defaultLegendAndSystemDetailTextFontHeight
            modelNameText.Location = New Point3d(modelNameX, rowHeight, 0)
            modelNameText.Contents = item.ModelName
            height = modelNameText.ActualHeight
            modelNameText.Color = Teigha.Colors.Color.FromColor(_textColor)
        End Using
        ' The count column is written only for a positive count, formatted as "(x3)" for a count
        ' of 3.
        If item.Count > 0 Then
            Using countText As New MText
                countText.SetDatabaseDefaults(pDb)
                newBtr.AppendEntity(countText)
                countText.Attachment = AttachmentPoint.TopLeft
                countText.TextStyleId = _legendTextStyleId
                countText.SetLayerId(_legendLayerId, True)
                countText.TextHeight = _defaultLegendAndSystemDetailTextFontHeight
                countText.Location = New Point3d(countX, rowHeight, 0)
                countText.Contents = String.Format("(x{0})", item.Count)
                countText.Color = Teigha.Colors.Color.FromColor(_textColor)
            End Using
        End If
        Return height
    End Function

    ''' <summary>
    ''' Renders the legend into a 300-dpi bitmap saved as Legends.bmp in the temporary folder and
    ''' inserts it as an image at the origin. A first pass measures the image height, a second pass
    ''' draws the rows with AddLegendsItemRowImage. Unlike AddLegend, the frame and backing face
    ''' extend upward to +height. The frame and face are drawn in both modes.
    ''' </summary>
    Private Function AddLegendImage(btrId As ObjectId) As ObjectId
        Dim legendId As ObjectId = Nothing
        Using btr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using pDb As Database = btr.Database
                If _branchLegends.Count > 0 OrElse _componentLegends.Count > 0 OrElse _pipeDiameterLegends.Count > 0 Then
                    Dim imagePath As String = IO.Path.Combine(TemporaryFolderPath, "Legends.bmp")
                    Dim dpi As Integer = 300
                    ' Drawing units are turned into pixels by dpi / 96 = 3.125, so a font height
                    ' of 7 becomes 21.875.
                    Dim legendFont As New System.Drawing.Font(_textStyle, CSng(_defaultLegendAndSystemDetailTextFontHeight * (dpi / 96)))
                    Dim imageHeight As Integer = 0
                    Dim points As List(Of Point3d)
                    ' This bitmap only supplies a Graphics for MeasureString; its square size does
                    ' not affect the measured height.
                    Using measureBitmap As New System.Drawing.Bitmap(CInt(_legendWidth * (dpi / 96)), CInt(_legendWidth * (dpi / 96)))
                        Using measureGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(measureBitmap)
                            measureGraphics.PageUnit = System.Drawing.GraphicsUnit.Pixel
                            imageHeight += 5
                            Dim rowHeight As Double
                            ' One sample string gives a single row height used for every row, to
                            ' match the drawing pass: 5 at the top, then each row's height plus 5.
                            ' Example with a row height of 33.4 and three rows: 5, 38, 43, 76, 81,
                            ' 114, 119 pixels.
                            Dim textSize As System.Drawing.SizeF = measureGraphics.MeasureString("Projects", legendFont)
                            rowHeight = textSize.Height
                            For Each legend As KeyValuePair(Of String, LegendItem) In _branchLegends
                                imageHeight = CInt(imageHeight + rowHeight)
                                imageHeight += 5
                            Next
                            For Each legend As KeyValuePair(Of String, LegendItem) In _componentLegends
                                imageHeight = CInt(imageHeight + rowHeight)
                                imageHeight += 5
                            Next
                            For Each legend As KeyValuePair(Of String, LegendItem) In _pipeDiameterLegends
                                imageHeight = CInt(imageHeight + rowHeight)
                                imageHeight += 5
                            Next
                        End Using
                    End Using
                    Using legendBitmap As New System.Drawing.Bitmap(CInt(_legendWidth * (dpi / 96)), imageHeight)
                        Dim legendGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(legendBitmap)
                        ' The background is filled with _whiteBackColor and then made transparent
                        ' on that colour before saving, so only the text pixels stay opaque over
                        ' the white backing face.
                        legendGraphics.Clear(_whiteBackColor)
                        legendGraphics.PageUnit = System.Drawing.GraphicsUnit.Pixel
                        Dim rowPosition As Double = 5
                        For Each legend As KeyValuePair(Of String, LegendItem) In _branchLegends
                            rowPosition += AddLegendsItemRowImage(dpi, legendGraphics, legendFont, legend.Value, rowPosition)
                            rowPosition += 5
                        Next
                        For Each legend As KeyValuePair(Of String, LegendItem) In _componentLegends
                            rowPosition += AddLegendsItemRowImage(dpi, legendGraphics, legendFont, legend.Value, rowPosition)
                            rowPosition += 5
                        Next
                        For Each legend As KeyValuePair(Of String, LegendItem) In _pipeDiameterLegends
                            rowPosition += AddLegendsItemRowImage(dpi, legendGraphics, legendFont, legend.Value, rowPosition)
                            rowPosition += 5
                        Next
                        legendBitmap.MakeTransparent(_whiteBackColor)
                        legendBitmap.Save(imagePath)
                        If legendGraphics IsNot Nothing Then
                            legendGraphics.Dispose()
                        End If
                    End Using
                    legendFont.Dispose()
                    ' The pixel height is turned back into drawing units; 119 pixels gives 119 /
                    ' 3.125 = 38.08, stored as 38.
                    _legendHeight = CInt(imageHeight / (dpi / 96))
                    points = New List(Of Point3d)
                    points.Add(New Point3d(0, 0, 0))
                    points.Add(New Point3d(0, _legendHeight, 0))
                    points.Add(New Point3d(_legendWidth, _legendHeight, 0))
                    points.Add(New Point3d(_legendWidth, 0, 0))
                    points.Add(New Point3d(0, 0, 0))
                    Add3dPolyline(btrId, points, _legendLayerId, _textColor)
                    points = New List(Of Point3d)
                    points.Add(New Point3d(0, 0, -1))
                    points.Add(New Point3d(0, _legendHeight, -1))
                    points.Add(New Point3d(_legendWidth, _legendHeight, -1))
                    points.Add(New Point3d(_legendWidth, 0, -1))
                    AddPolyFaceMesh(pDb, btr, points, _legendLayerId, _whiteBackColor)
                    ' Width and height grow by one unit after the frame is drawn, so the image is
                    ' placed one unit larger than the frame.
                    _legendWidth += 1
                    _legendHeight += 1
                    AddImage(btrId, Point3d.Origin, imagePath, LegendName, _legendWidth, _legendHeight, _legendLayerId)
                End If
            End Using
        End Using
        Return legendId
    End Function

    ''' <summary>
    ''' Draws one legend row into the bitmap with the same column layout as AddLegendsItemRow,
    ''' scaled by dpi / 96 into pixels, with rowHeight as the row's top Y. It returns the tallest
    ''' measured height of the strings drawn, each rounded to a whole pixel, which the caller adds
    ''' to its row position.
    ''' </summary>
    Private Function AddLegendsItemRowImage(dpi As Integer, g As System.Drawing.Graphics, font As System.Drawing.Font, item As LegendItem, rowHeight As Double) As Double
        Dim height As Double = 0
        Dim markX As Double = 3.0F * (_defaultLegendAndSystemDetailTextFontHeight / 7.0F) * (dpi / 96)
        Dim modelNameX As Double = _branchSize * (_defaultLegendAndSystemDetailTextFontHeight / 7.0F) * (dpi / 96)
        Dim countX As Double = 130.0F * (_defaultLegendAndSystemDetailTextFontHeight / 7.0F) * (dpi / 96)
        Dim textBrush As New System.Drawing.SolidBrush(_textColor)
        g.DrawString(item.Mark, font, textBrush, New System.Drawing.PointF(CSng(markX), CSng(rowHeight)))
        Dim textHeight As Integer = CInt(g.MeasureString(item.Mark, font).Height)
        If textHeight > height Then
            height = textHeight
        End If
        g.DrawString(item.ModelName, font, textBrush, New System.Drawing.PointF(CSng(modelNameX), CSng(rowHeight)))
        textHeight = CInt(g.MeasureString(item.ModelName, font).Height)
        If textHeight > height Then
            height = textHeight
        End If
        ' As in the MText legend, the count appears only for a positive count.
        If item.Count > 0 Then
            g.DrawString(String.Format("(x{0})", item.Count), font, textBrush, New System.Drawing.PointF(CSng(countX), CSng(rowHeight)))
            textHeight = CInt(g.MeasureString(String.Format("(x{0})", item.Count), font).Height)
            If textHeight > height Then
                height = textHeight
            End If
        End If
        textBrush.Dispose()
        Return height
    End Function

    ''' <summary>
    ''' Writes the system detail table into btrId, using the text from GetSystemDetailText: each key
    ''' is shown beside its first line, and its further lines get a blank label. Rows advance
    ''' downward by their returned height plus 5, starting 3 below the top. Afterwards it draws a
    ''' frame around the rows, adds a white backing face on screen and stores the frame size in
    ''' _systemDetailWidth and _systemDetailHeight. It returns btrId.
    ''' </summary>
    Private Function AddSystemDetail(btrId As ObjectId) As ObjectId
        Dim detailId As ObjectId = btrId
        Using btr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using pDb As Database = btr.Database
                Dim rowPosition As Double = 3
                Dim details As Dictionary(Of String, List(Of String)) = GetSystemDetailText()
                Dim points As List(Of Point3d)
                For Each key As String In details.Keys
                    Dim index As Integer = 0
                    For Each line As String In details(key)
                        ' Only the first line of each key carries the key as its label, so a key's
                        ' lines read as one group.
                        If index = 0 Then
                            rowPosition += AddSystemDetailRow(pDb, btr, key, line, -1 * rowPosition)
                        Else
                            rowPosition += AddSystemDetailRow(pDb, btr, "", line, -1 * rowPosition)
                        End If
                        rowPosition += 5
                        index += 1
                    Next
                Next
                ' As in AddLegend, the width comes from the bounds of everything in the block
                ' record plus 10 units, and the height from the final row position.
                _systemDetailWidth = CInt(btr.Bounds.Value.MaxPoint.X - btr.Bounds.Value.MinPoint.X + 10)
                _systemDetailHeight = CInt(rowPosition)
                points = New List(Of Point3d)
                points.Add(New Point3d(0, 0, 0))
                points.Add(New Point3d(0, -1 * _systemDetailHeight, 0))
                points.Add(New Point3d(_systemDetailWidth, -1 * _systemDetailHeight, 0))
                points.Add(New Point3d(_systemDetailWidth, 0, 0))
                points.Add(New Point3d(0, 0, 0))
                Add3dPolyline(btrId, points, _systemDetailLayerId, _textColor)
                ' The backing face is added only on screen, at Z = -1 behind the detail text.
                If Not _isOutput Then
                    points = New List(Of Point3d)
                    points.Add(New Point3d(0, 0, -1))
                    points.Add(New Point3d(0, -1 * _systemDetailHeight, -1))
                    points.Add(New Point3d(_systemDetailWidth, -1 * _systemDetailHeight, -1))
                    points.Add(New Point3d(_systemDetailWidth, 0, -1))
                    AddPolyFaceMesh(pDb, btr, points, _systemDetailLayerId, _whiteBackColor)
                End If
                _systemDetailHeight = CInt(rowPosition)
            End Using
        End Using
        Return detailId
    End Function

End Class
