' Builds the system detail table and the symbol marks of an isometric drawing page inside Teigha
' DWG block records. GetSystemDetailText gathers labelled values, and GetTextList wraps them into
' 30-character lines. AddSystemDetailImage measures and draws those lines through
' AddSystemDetailItemRowImage into a bitmap file, then frames it and inserts it as an image;
' AddSystemDetailRow lays out a row as MText instead. Both system detail paths write the shared
' _systemDetailWidth, and all their spacing scales with
' _defaultLegendAndSystemDetailTextFontHeight. CreateMark composes marks from AddRectangle,
' AddCircle and AddLine, and AddLegendMark inserts a reference to a mark block obtained from
' GetMark. Most entity helpers take the target block record's id, open it for write and append new
' entities to it.
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports System.Drawing
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class IsometricDrawingPage
    Implements IDisposable

#Region "System Detail Add Methods"

    ''' <summary>
    ''' Adds one two-column row of the system detail table as MText entities in the block and
    ''' returns the row's height, the taller of the two texts' ActualHeight. Both columns are
    ''' attached top-left at y = rowHeight, so the caller must place the next row using the returned
    ''' value.
    ''' </summary>
    Private Function AddSystemDetailRow(ByVal pDb As Database, ByVal newBtr As BlockTableRecord, ByVal col1Text As String, ByVal col2Text As String, ByVal rowHeight As Double) As Double
        Dim maxRowHeight As Double = 0
        ' Column offsets scale with the font height divided by 7. At a height of 7 the first
        ' column starts at x = 3 and the second at x = 100; at a height of 14 they start at 6 and
        ' 200.
        Dim col1RowWidth As Double = 3 * (_defaultLegendAndSystemDetailTextFontHeight / 7)
        Dim col2RowWidth As Double = 100 * (_defaultLegendAndSystemDetailTextFontHeight / 7)
        Dim newWidth As Double = 0 * (_defaultLegendAndSystemDetailTextFontHeight / 7)

        Using mText As New MText
            mText.SetDatabaseDefaults(pDb)
            newBtr.AppendEntity(mText)
            mText.Attachment = AttachmentPoint.TopLeft
            mText.TextStyleId = _legendTextStyleId
            mText.SetLayerId(_systemDetailLayerId, True)

            mText.TextHeight = _defaultLegendAndSystemDetailTextFontHeight
            mText.Location = New Point3d(col1RowWidth, rowHeight, 0)
            mText.Contents = col1Text
            ' The first column's height seeds the maximum, and the second column replaces it only
            ' if it is taller.
            maxRowHeight = mText.ActualHeight
            mText.Color = Teigha.Colors.Color.FromColor(_textColor)
        End Using

        Using mText As New MText
            mText.SetDatabaseDefaults(pDb)
            newBtr.AppendEntity(mText)
            mText.Attachment = AttachmentPoint.TopLeft
            mText.TextStyleId = _legendTextStyleId
            mText.SetLayerId(_systemDetailLayerId, True)

            mText.TextHeight = _defaultLegendAndSystemDetailTextFontHeight
            mText.Location = New Point3d(col2RowWidth, rowHeight, 0)
            mText.Contents = col2Text
            If mText.ActualHeight > maxRowHeight Then
                maxRowHeight = mText.ActualHeight
            End If
            mText.Color = Teigha.Colors.Color.FromColor(_textColor)
            ' Row width is the second column's start plus its measured width plus a 3-unit margin.
            ' With height 7 and a 42-unit-wide value, that is 100 + 42 + 3 = 145.
            newWidth = col2RowWidth + mText.ActualWidth + 3
        End Using

        ' _systemDetailWidth only grows, so after all rows it holds the widest row, rounded to an
        ' integer by CInt.
        If _systemDetailWidth < newWidth Then
            _systemDetailWidth = CInt(newWidth)
        End If

        Return maxRowHeight
    End Function

    ''' <summary>
    ''' Renders the whole system detail table into a 300 dpi bitmap and saves it in the temporary
    ''' folder as SystemDetailName plus ".bmp". It then adds a frame, a white backing face and the
    ''' image to the block, and sets _systemDetailWidth and _systemDetailHeight to the table's size
    ''' in drawing units.
    ''' </summary>
    Private Function AddSystemDetailImage(ByVal btrId As ObjectId) As ObjectId
        Dim oid As New ObjectId

        Using newBtr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using pDb = newBtr.Database
                Dim imageFilePath As String = System.IO.Path.Combine(TemporaryFolderPath, SystemDetailName & ".bmp")
                Dim adjustDpi As Integer = 300
                ' Sizes are scaled by 300/96 = 3.125 to give the bitmap enough pixels. A text
                ' height of 7 gives a 21.875-unit font, and the second column starts at 70 × 1 ×
                ' 3.125 = 218.75 pixels.
                Dim font = New System.Drawing.Font(_textStyle, _defaultLegendAndSystemDetailTextFontHeight * (adjustDpi / 96))
                Dim imageWidth As Integer = 0
                Dim imageHeight As Integer = 0
                Dim col2StartWidth As Double = 70 * (_defaultLegendAndSystemDetailTextFontHeight / 7) * (adjustDpi / 96)
                ' The dictionary is built once and walked in both passes, so measuring and drawing
                ' see the same labels and lines.
                Dim detailTextDictionary As Dictionary(Of String, List(Of String)) = GetSystemDetailText()
                Dim pts As List(Of Point3d)

                ' The first pass only measures. A scratch bitmap supplies a Graphics object to
                ' compute the final image size, because a Bitmap's size is fixed when it is
                ' constructed.
                Using b As New Bitmap(CInt(_legendWidth * (adjustDpi / 96)), CInt(_legendWidth * (adjustDpi / 96)))
                    Using g As Graphics = Graphics.FromImage(b)
                        Dim newWidth As Integer = 0
                        g.PageUnit = GraphicsUnit.Pixel
                        imageHeight = 5

                        ' Every row is given the height of one sample string, so the image height
                        ' is 5 + (row height + 5) per line. With a 30-pixel row and 4 lines that
                        ' is 5 + 4 × 35 = 145 pixels; each sum is rounded back into the Integer.
                        Dim ms As SizeF = g.MeasureString("Projects", font)
                        Dim eachRowHeight As Double = ms.Height

                        For Each key As String In detailTextDictionary.Keys
                            For Each item As String In detailTextDictionary.Item(key)
                                imageHeight = imageHeight + eachRowHeight
                                imageHeight = imageHeight + 5


                                ' The image width is the widest second-column line's measured
                                ' width, plus that column's start, plus a 3-pixel margin.
                                newWidth = col2StartWidth + g.MeasureString(item, font).Width + 3
                                If imageWidth < newWidth Then
                                    imageWidth = newWidth
                                End If
                            Next
                        Next
                    End Using
                End Using

                ' The second pass draws onto a white canvas of the measured size. y starts at 5
                ' and advances by each row's drawn height plus 5, matching the spacing assumed in
                ' the first pass.
                Using bmp As New Bitmap(imageWidth, imageHeight)
                    Dim e As Graphics = Graphics.FromImage(bmp)
                    e.Clear(_whiteBackColor)
                    e.PageUnit = GraphicsUnit.Pixel

                    '高さ計算
                    Dim rowHeight As Double = 5
                    For Each key As String In detailTextDictionary.Keys
                        Dim col As Integer = 0
                        For Each item As String In detailTextDictionary.Item(key)
                            ' Only the first line of each label's list carries the label in the
                            ' first column. Wrapped continuation lines leave that column blank, so
                            ' they read as part of the same entry.
                            If col = 0 Then
                                rowHeight += AddSystemDetailItemRowImage(adjustDpi, e, font, key, item, rowHeight)
                            Else
                                rowHeight += AddSystemDetailItemRowImage(adjustDpi, e, font, "", item, rowHeight)
                            End If
                            rowHeight = rowHeight + 5
                            col = col + 1
                        Next
                    Next

                    ' White is made transparent before saving, so only the text pixels cover what
                    ' lies beneath the image; the white face added below supplies the background.
                    bmp.MakeTransparent(_whiteBackColor)
                    bmp.Save(imageFilePath)

                    If e IsNot Nothing Then
                        e.Dispose()
                    End If
                End Using
                font.Dispose()

                ' Converting back divides by 3.125, so a 1000 × 145 pixel image gives a 320 × 46
                ' unit table (CInt rounds 46.4 to 46).
                _systemDetailWidth = CInt(imageWidth / (adjustDpi / 96))
                _systemDetailHeight = CInt(imageHeight / (adjustDpi / 96))

                '枠線
                pts = New List(Of Point3d)
                ' The frame is a 3D polyline at z = 0 whose fifth point repeats the first, closing
                ' the outline.
                pts.Add(New Point3d(0, 0, 0))
                pts.Add(New Point3d(0, _systemDetailHeight, 0))
                pts.Add(New Point3d(_systemDetailWidth, _systemDetailHeight, 0))
                pts.Add(New Point3d(_systemDetailWidth, 0, 0))
                pts.Add(New Point3d(0, 0, 0))
                Add3dPolyline(btrId, pts, _systemDetailLayerId, _textColor)
                '白背景
                pts = New List(Of Point3d)
                ' The backing face sits at z = -1, one unit behind the frame and image, and uses
                ' the same four corners.
                pts.Add(New Point3d(0, 0, -1))
                pts.Add(New Point3d(0, _systemDetailHeight, -1))
                pts.Add(New Point3d(_systemDetailWidth, _systemDetailHeight, -1))
                pts.Add(New Point3d(_systemDetailWidth, 0, -1))
                AddPolyFaceMesh(pDb, newBtr, pts, _systemDetailLayerId, _whiteBackColor)

                ' The size grows by 1 only after the frame and face are drawn. The image is
                ' therefore inserted one unit wider and taller than the frame, and later readers
                ' of these fields see the enlarged size.
                _systemDetailWidth += 1
                _systemDetailHeight += 1

                AddImage(btrId, Point3d.Origin, imageFilePath, SystemDetailName, _systemDetailWidth, _systemDetailHeight, _systemDetailLayerId)


            End Using 'End Using pDb
        End Using

        Return oid
    End Function

    ''' <summary>
    ''' Draws one row of the bitmap table at the given y and returns its height in pixels: the
    ''' larger of the two measured string heights, each rounded to an integer. An empty string is
    ''' neither drawn nor measured, so a row with two empty columns returns 0.
    ''' </summary>
    Private Function AddSystemDetailItemRowImage(ByVal dpi As Integer, ByVal g As Graphics, ByVal font As Font, ByVal col1Text As String, ByVal col2Text As String, ByVal rowHeight As Double) As Double
        Dim maxRowHeight As Double = 0
        ' At 300 dpi and text height 7, the columns start at 3 × 3.125 = 9.375 and 218.75 pixels;
        ' the second matches col2StartWidth used when measuring.
        Dim col1RowWidth As Double = 3 * (_defaultLegendAndSystemDetailTextFontHeight / 7) * (dpi / 96)
        Dim col2RowWidth As Double = 70 * (_defaultLegendAndSystemDetailTextFontHeight / 7) * (dpi / 96)
        Dim myBrush As SolidBrush = New SolidBrush(_textColor)

        If col1Text.Length > 0 Then
            g.DrawString(col1Text, font, myBrush, New PointF(CSng(col1RowWidth), CSng(rowHeight)))
            Dim rowHeight1 As Integer = CInt(g.MeasureString(col1Text, font).Height)

            If rowHeight1 > maxRowHeight Then
                maxRowHeight = rowHeight1
            End If
        End If

        If col2Text.Length > 0 Then
            g.DrawString(col2Text, font, myBrush, New PointF(CSng(col2RowWidth), CSng(rowHeight)))
            Dim rowHeight2 As Integer = CInt(g.MeasureString(col2Text, font).Height)

            If rowHeight2 > maxRowHeight Then
                maxRowHeight = rowHeight2
            End If
        End If

        myBrush.Dispose()

        Return maxRowHeight
    End Function

    ''' <summary>
    ''' Builds the label-to-lines map for the table. Each entry is a localized label from
    ''' ResourceUtility paired with a value wrapped by GetTextList: customer name, subject name, the
    ''' tubing system text, today's short date, and the literal "None".
    ''' </summary>
    Private Function GetSystemDetailText() As Dictionary(Of String, List(Of String))
        Dim labelDictionary As New Dictionary(Of String, List(Of String))
        labelDictionary.Add(ResourceUtility.GetInstance().GetString("D0002F0022"), GetTextList(ActiveItem.TubingSystem.Document.Properties.CustomerName))
        ' If two labels resolve to the same localized string, the new lines are appended to the
        ' existing list, which avoids the duplicate-key exception that Add would throw.
        If labelDictionary.ContainsKey(ResourceUtility.GetInstance().GetString("D0002F0023")) = False Then
            labelDictionary.Add(ResourceUtility.GetInstance().GetString("D0002F0023"), GetTextList(ActiveItem.TubingSystem.Document.Properties.SubjectName))
        Else
            Dim subjectNameList As List(Of String) = labelDictionary.Item(ResourceUtility.GetInstance().GetString("D0002F0023"))
            subjectNameList.AddRange(GetTextList(ActiveItem.TubingSystem.Document.Properties.SubjectName))
        End If

        If labelDictionary.ContainsKey(ResourceUtility.GetInstance().GetString("D0002F0039")) = False Then
            labelDictionary.Add(ResourceUtility.GetInstance().GetString("D0002F0039"), GetTextList(ActiveItem.TubingSystem.Text))
        Else
            Dim listTubingTextList As List(Of String) = labelDictionary.Item(ResourceUtility.GetInstance().GetString("D0002F0039"))
            listTubingTextList.AddRange(GetTextList(ActiveItem.TubingSystem.Text))
        End If

        If labelDictionary.ContainsKey(ResourceUtility.GetInstance().GetString("D0002F0024")) = False Then
            labelDictionary.Add(ResourceUtility.GetInstance().GetString("D0002F0024"), GetTextList(Date.Now.ToShortDateString))
        Else
            Dim currentDateList As List(Of String) = labelDictionary.Item(ResourceUtility.GetInstance().GetString("D0002F0024"))
            currentDateList.AddRange(GetTextList(Date.Now.ToShortDateString))
        End If

        If labelDictionary.ContainsKey(ResourceUtility.GetInstance().GetString("D0002F0025")) = False Then
            labelDictionary.Add(ResourceUtility.GetInstance().GetString("D0002F0025"), GetTextList("None"))
        Else
            Dim noneList As List(Of String) = labelDictionary.Item(ResourceUtility.GetInstance().GetString("D0002F0025"))
            noneList.AddRange(GetTextList("None"))
        End If

        Return labelDictionary
    End Function

    ''' <summary>
    ''' Splits text into 30-character pieces for the table. 65 characters give pieces of 30, 30 and
    ''' 5, exactly 30 characters give one piece, and an empty string gives a single empty line so
    ''' its label still gets a row.
    ''' </summary>
    Private Function GetTextList(ByVal text As String) As List(Of String)
        Dim newTextList As New List(Of String)

        If text.Length > 0 Then
            Dim idx As Integer = 0
            Dim lineCount As Integer = 30

            ' idx stays 0, because each full piece is removed from the front of text. Once fewer
            ' than 30 characters remain, the rest is added whole and text is emptied, which ends
            ' the loop.
            Do While idx < text.Length
                If lineCount > text.Length Then
                    newTextList.Add(text)
                    text = ""
                Else
                    newTextList.Add(text.Substring(idx, lineCount))
                    text = text.Remove(idx, lineCount)
                End If
            Loop
        Else
            newTextList.Add("")
        End If

        Return newTextList
    End Function

#End Region

    ''' <summary>
    ''' Draws a mark centred on pt in the given block. The outline is a square of side size for a
    ''' room's corrected-capacity mark and a circle of diameter size otherwise; type then chooses
    ''' the inner symbol.
    ''' </summary>
    Private Function CreateMark(ByVal btrId As ObjectId, ByVal pt As Point3d, ByVal size As Double, ByVal layerId As ObjectId, type As TubingSystemDrawing.UnitCommentKeys, ByVal isRoom As Boolean) As ObjectId
        Dim oid As New ObjectId

        Using newBtr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using pDb = newBtr.Database
                '円または四角を書く
                If isRoom AndAlso type = TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity Then
                    AddRectangle(btrId, pt, size, size, layerId, _markColor)
                Else
                    AddCircle(btrId, pt, size / 2, layerId, _markColor)
                End If

                ' Inner symbols scale with size: with size 8, plWidth is 2 and plHeightPart is 1.
                Dim plHeightPart As Double = size / 8
                Dim plWidth As Double = size / 4

                Select Case type
                    Case TubingSystemDrawing.UnitCommentKeys.RequiredCapacity '四角の中に三角
                        ' The two lines meet at (pt.X + plWidth, pt.Y), forming a right-pointing
                        ' chevron that reaches plWidth above and below the centre.
                        AddLine(btrId, New Point3d(pt.X - plWidth, pt.Y + plWidth, pt.Z), New Point3d(pt.X + plWidth, pt.Y, pt.Z), layerId, _markColor)
                        AddLine(btrId, New Point3d(pt.X + plWidth, pt.Y, pt.Z), New Point3d(pt.X - plWidth, pt.Y - plWidth, pt.Z), layerId, _markColor)

                    Case TubingSystemDrawing.UnitCommentKeys.CorrectedCapacity   '四角の中に二本並行線
                        ' Two horizontal lines lie plHeightPart above and below the centre, each 2
                        ' × plWidth long; with size 8 they run from x - 2 to x + 2 at y ± 1.
                        AddLine(btrId, New Point3d(pt.X - plWidth, pt.Y + plHeightPart, pt.Z), New Point3d(pt.X + plWidth, pt.Y + plHeightPart, pt.Z), layerId, _markColor)
                        AddLine(btrId, New Point3d(pt.X - plWidth, pt.Y - plHeightPart, pt.Z), New Point3d(pt.X + plWidth, pt.Y - plHeightPart, pt.Z), layerId, _markColor)

                    Case TubingSystemDrawing.UnitCommentKeys.Capabilities    '四角の中に丸
                        ' The inner circle has radius size/4, half the outer circle's radius. Any
                        ' type not listed gets only the outline.
                        AddCircle(btrId, pt, plWidth, layerId, _markColor)

                End Select

            End Using 'End Using pDb
        End Using

        Return oid
    End Function

    ''' <summary>
    ''' Draws an axis-aligned rectangle centred on pt at pt's Z, as four separate line entities
    ''' joining the corners clockwise from the top-left.
    ''' </summary>
    Private Function AddRectangle(ByVal btrId As ObjectId, pt As Point3d, width As Double, height As Double, layerId As ObjectId, color As Color) As ObjectId
        Dim oid As New ObjectId

        Using blockTableRecord As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using database = blockTableRecord.Database
                Dim inner1 As Point3d = New Point3d(pt.X - width / 2, pt.Y + height / 2, pt.Z)
                Dim inner2 As Point3d = New Point3d(pt.X + width / 2, pt.Y + height / 2, pt.Z)
                Dim inner3 As Point3d = New Point3d(pt.X + width / 2, pt.Y - height / 2, pt.Z)
                Dim inner4 As Point3d = New Point3d(pt.X - width / 2, pt.Y - height / 2, pt.Z)

                AddLine(btrId, inner1, inner2, layerId, color)
                AddLine(btrId, inner2, inner3, layerId, color)
                AddLine(btrId, inner3, inner4, layerId, color)
                AddLine(btrId, inner4, inner1, layerId, color)

            End Using
        End Using

        Return oid
    End Function

    ''' <summary>
    ''' Adds a circle and returns its id. When isFill is set, a region built from the circle is
    ''' given fillColor and an alpha of 255 and is appended to the block before the circle.
    ''' </summary>
    Private Function AddCircle(ByVal btrId As ObjectId, pt As Point3d, radius As Double, layerId As ObjectId, color As Color, Optional isFill As Boolean = False, Optional fillColor As Color = Nothing) As ObjectId
        Dim oid As New ObjectId

        Using blockTableRecord As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using database = blockTableRecord.Database
                Using circle = New Teigha.DatabaseServices.Circle()
                    circle.SetDatabaseDefaults(database)
                    circle.Center = pt
                    circle.Radius = radius
                    circle.Color = Teigha.Colors.Color.FromColor(color)

                    If isFill = True Then
                        Dim objs = New Teigha.DatabaseServices.DBObjectCollection
                        objs.Add(circle)

                        ' CreateFromCurves builds regions from the closed circle; each resulting
                        ' region is appended to the block, and then its wrapper is disposed.
                        Using col As Teigha.DatabaseServices.DBObjectCollection = Teigha.DatabaseServices.Region.CreateFromCurves(objs)
                            For Each reg As DBObject In col
                                Dim regionEntity = CType(reg, Teigha.DatabaseServices.Entity)
                                regionEntity.Transparency = New Teigha.Colors.Transparency(255)
                                regionEntity.Color = Teigha.Colors.Color.FromColor(fillColor)
                                blockTableRecord.AppendEntity(regionEntity)
                                reg.Dispose()
                            Next
                        End Using
                    End If

                    oid = blockTableRecord.AppendEntity(circle)
                End Using 'End Using circle
            End Using
        End Using

        Return oid
    End Function

    ''' <summary>
    ''' Adds an MText at pt and returns its id. pinType picks which point of the text box pt
    ''' anchors, CenterMiddle by default; a pin type not listed leaves Attachment unset here.
    ''' </summary>
    Private Function AddMText(ByVal btrId As ObjectId, pt As Point3d, text As String, height As Double, color As Color, textLayerId As ObjectId, layerId As ObjectId, Optional width As Double = 0, Optional pinType As SdoShapePinTypes = SdoShapePinTypes.CenterMiddle) As ObjectId
        Dim oid As New ObjectId

        Using blockTableRecord As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using database = blockTableRecord.Database
                Using mText = New Teigha.DatabaseServices.MText()
                    mText.SetDatabaseDefaults(database)
                    blockTableRecord.AppendEntity(mText)
                    mText.Location = pt
                    mText.TextHeight = height

                    ' A width of 0 leaves Width unset, so this method applies no wrapping width.
                    If width <> 0 Then
                        mText.Width = width
                    End If

                    Select Case pinType
                        Case SdoShapePinTypes.LeftTop
                            mText.Attachment = AttachmentPoint.TopLeft

                        Case SdoShapePinTypes.CenterTop
                            mText.Attachment = AttachmentPoint.TopCenter

                        Case SdoShapePinTypes.RightTop
                            mText.Attachment = AttachmentPoint.TopRight

                        Case SdoShapePinTypes.RightMiddle
                            mText.Attachment = AttachmentPoint.MiddleRight

                        Case SdoShapePinTypes.CenterMiddle
                            mText.Attachment = AttachmentPoint.MiddleCenter

                        Case SdoShapePinTypes.LeftMiddle
                            mText.Attachment = AttachmentPoint.MiddleLeft

                        Case SdoShapePinTypes.RightBottom
                            mText.Attachment = AttachmentPoint.BottomRight

                        Case SdoShapePinTypes.CenterBottom
                            mText.Attachment = AttachmentPoint.BottomCenter

                        Case SdoShapePinTypes.LeftBottom
                            mText.Attachment = AttachmentPoint.BottomLeft
                    End Select

                    mText.Contents = text
                    mText.Color = Teigha.Colors.Color.FromColor(color)
                    ' The text style comes from textLayerId, while layerId sets the layer.
                    mText.TextStyleId = textLayerId
                    mText.SetLayerId(layerId, True)

                    ' The id is read after AppendEntity, which gave the MText its database id.
                    oid = mText.Id
                End Using 'End Using mText
            End Using
        End Using

        Return oid
    End Function

    ''' <summary>
    ''' Appends one face to a polyface mesh and fills its vertex slots in order from points, which
    ''' hold the mesh's vertex numbers. Every call resets the whole mesh's transparency and color to
    ''' the given values.
    ''' </summary>
    Private Sub AppendFaceRecord(pMesh As Teigha.DatabaseServices.PolyFaceMesh, points As List(Of Int16), color As Color)
        Using faceRecord As New Teigha.DatabaseServices.FaceRecord
            pMesh.AppendFaceRecord(faceRecord)
            pMesh.Transparency = New Teigha.Colors.Transparency(255)
            pMesh.Color = Teigha.Colors.Color.FromColor(color)

            For i As Integer = 0 To points.Count - 1
                Dim point As Int16 = points.Item(i)
                faceRecord.SetVertexAt(CShort(i), point)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Adds a point light at pt with the given color to the block and returns its id.
    ''' </summary>
    Private Function AddLights(btrId As ObjectId, pt As Point3d, color As Color) As ObjectId
        Dim oid As New ObjectId

        Using blockTableRecord As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using light = New Teigha.DatabaseServices.Light()
                light.SetDatabaseDefaults(blockTableRecord.Database)
                blockTableRecord.AppendEntity(light)
                light.Position = pt
                light.LightType = Teigha.GraphicsInterface.DrawableType.PointLight
                light.Color = Teigha.Colors.Color.FromColor(color)
                oid = light.Id

            End Using 'End Using light
        End Using

        Return oid
    End Function

    Private Function ToAlphabet(ByVal index As Integer, ByVal isLarge As Boolean) As String
        Dim source As String = "abcdefghijklmnopqrstuvwxyz"
        Dim result As String = String.Empty
        Dim remainder As Integer = 0

        ' Each pass takes index Mod 26 as a letter and prepends it. The loop stops when the
        ' quotient minus one falls below zero. 0 gives "a", 25 gives "z" and 26 gives "aa".
        Do
            ' Continuing the same scheme, 701 gives "zz" and 702 gives "aaa".
            remainder = index Mod 26
            result = source.Chars(remainder) & result
            index = index \ 26 - 1

        Loop While (0 <= index)

        ' isLarge upper-cases the whole result, so 27 gives "ab", or "AB" when isLarge is set.
        If isLarge = True Then
            result = result.ToUpper()
        End If

        Return result
    End Function

    '凡例下の図面を追加する
    Private Function AddLegendMark(ByVal btrId As ObjectId, ByVal pt As Point3d, ByVal modelName As String, ByVal type As ObjectTypeKeys, ByVal layerId As ObjectId) As ObjectId
        ' Inserts a reference to a mark block at pt. AddLegends returns the model number for
        ' modelName and type, and that number names the block record that GetMark builds or finds.
        Dim oid As New ObjectId
        Dim modelNum As String = AddLegends(modelName, type)
        Dim btrName As String = ""
        Dim newBtrId As ObjectId

        ' The block name is a type prefix followed by the model number, for example "Branch" plus
        ' the number for a branch. A type not listed leaves the name empty.
        Select Case type
            Case ObjectTypeKeys.分岐菅
                btrName = "Branch" & modelNum

            Case ObjectTypeKeys.ヘッダー
                btrName = "Header" & modelNum

            Case ObjectTypeKeys.電磁弁
                btrName = "FlowSelector" & modelNum

            Case ObjectTypeKeys.配管
                btrName = "Pipe" & modelNum

            Case ObjectTypeKeys.PMVキット
                btrName = "PmvKit" & modelNum

            Case ObjectTypeKeys.シャットオフバルブ
                btrName = "ShutoffValve" & modelNum
        End Select

        newBtrId = GetMark(btrId, btrName, type, modelNum, layerId)

        Using blockTableRecord As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using database = blockTableRecord.Database
                ' The block table is opened for write and disposed in the Finally block, whether
                ' or not the insertion throws.
                Dim bt As BlockTable = CType(database.BlockTableId.GetObject(OpenMode.ForWrite), BlockTable)

                Try
                    Using newBlockReference As New Teigha.DatabaseServices.BlockReference(pt, btrId)
                        newBlockReference.SetDatabaseDefaults(database)
                        oid = blockTableRecord.AppendEntity(newBlockReference)
                        ' The reference is constructed with btrId and then pointed at newBtrId, so
                        ' it shows the mark block rather than the block it is placed in.
                        newBlockReference.BlockTableRecord = newBtrId
                        ' The reference goes on the same layerId that was passed to GetMark.
                        newBlockReference.SetLayerId(layerId, True)

                        oid = newBlockReference.Id
                    End Using
                Finally
                    If bt IsNot Nothing Then
                        bt.Dispose()
                    End If
                End Try
            End Using
        End Using

        Return oid
    End Function

End Class
