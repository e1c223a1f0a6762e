' Exercises the SdoPage drawing model: shapes on a page hosted in a WinForms form, painting to the
' screen or to a bitmap print surface, selection, clipboard, undo and redo, grouping, paper sizes,
' and XML save and load with side files. DXF import is tested by writing minimal group-code text
' (a code line, then its value line) to a unique temp file, reading it with
' DirectDXFStream.LoadFile, and passing the stream to DirectDXFforPage.Load, whose return value is
' the number of shapes added. On-screen tests get their page from NewPage; offscreen tests draw
' through an SdoDevice given a world size and a left-top world corner.
Imports System.IO
Imports System.Text
Imports System.Xml

Public Class DrawingObjectsTests

    ' A page shown on a form, with a line and a rectangle on it.
    Private Shared Function NewPage(form As Form) As SdoPage
        Dim page As New SdoPage(New SdoRoot())
        form.Size = New Size(400, 300)
        ' The owner is set before Activate, and the tests that paint, hit-test or click need the
        ' window client the page gets on the form.
        page.OwnerContainer = form
        page.Activate()
        page.Shapes.AddLine(0, 0, 100, 50)
        page.Shapes.AddRectangle(New SdoPoint(10, 10), New SdoPoint(60, 40))
        Return page
    End Function

    Private Shared Function Xml(page As SdoPage) As String
        Dim sb As New StringBuilder()
        Using w = XmlWriter.Create(sb)
            ' The page writes its content inside a "Page" root element, so the output is a single
            ' well-formed document that XmlDocument.LoadXml accepts; side files go to the temp
            ' folder.
            w.WriteStartElement("Page")
            page.WriteXml(w, New SdoWriteXmlIOArgs(Path.GetTempPath()))
            w.WriteEndElement()
        End Using
        Return sb.ToString()
    End Function

    ' What the page's window shows, painted through its own Paint handler.
    Private Shared Function Shot(page As SdoPage) As Bitmap
        ' DoEvents lets pending window messages such as paints run first, so the copied bitmap
        ' shows the latest drawing.
        Application.DoEvents()
        Dim box = page.WindowClient
        Dim bmp As New Bitmap(box.Width, box.Height)
        box.DrawToBitmap(bmp, New Rectangle(0, 0, box.Width, box.Height))
        Return bmp
    End Function

    Private Shared Function Pixels(bmp As Bitmap) As IEnumerable(Of Integer)
        ' Pixels are listed column by column as ARGB integers, so two shots of the same size
        ' compare pixel for pixel as sequences.
        Return From x In Enumerable.Range(0, bmp.Width) From y In Enumerable.Range(0, bmp.Height) Select bmp.GetPixel(x, y).ToArgb()
    End Function

    <Fact>
    Public Sub PageOnControl_AddsDrawsAndSelectsShapes()
        Using form As New Form()
            Dim page = NewPage(form)
            form.Show()
            page.Draw()
            Dim drawn = Shot(page)
            ' World point (50, 25) is the midpoint of the line from (0, 0) to (100, 50);
            ' GetDevicePoint maps it to the pixel that must be black.
            Dim mid = page.ScreenDevice.GetDevicePoint(New SdoPoint(50, 25))
            Assert.Equal(Color.Black.ToArgb(), drawn.GetPixel(mid.X, mid.Y).ToArgb())
            page.SelectAll()
            Assert.Equal(2, page.Selection.Count)
            Assert.True(page.CanCopy())
            ' With both shapes selected the picture changes, so the second shot differs from the
            ' first in at least one pixel.
            Assert.NotEqual(Pixels(drawn), Pixels(Shot(page)))
        End Using
    End Sub

    <Fact>
    Public Sub WriteXmlThenLoadXml_GivesTheSameShapes()
        Using form As New Form()
            Dim page = NewPage(form)
            page.Layers.Add(5, "Walls")
            Dim text = Xml(page)
            Dim doc As New XmlDocument()
            doc.LoadXml(text)
            ' page2 shares page's root; shapes are compared by type, key and three values of their
            ' vertex bounding rect, so equal keys show that LoadXml keeps them.
            Dim page2 As New SdoPage(page.Root)
            page2.LoadXml(doc.DocumentElement, New SdoReadXmlIOArgs(Path.GetTempPath()))
            Dim shapes = Function(p As SdoPage) p.Shapes.Cast(Of SdoShape).Select(Function(sh) String.Join(",",
                sh.ShapeType, sh.Key, sh.Vertexes.GetRectRegion().X1, sh.Vertexes.GetRectRegion().Y2, sh.Vertexes.GetRectRegion().X2))
            Assert.Equal(shapes(page), shapes(page2))
            Assert.Equal("Walls", page2.Layers(5).Text)
        End Using
    End Sub

    <Fact>
    Public Sub DxfImport_LoadsLinesOnTheirLayer()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dxf")
        ' Layer OFF has colour -1; in DXF a negative colour number marks a layer that is off. Its
        ' line is not imported, so Load returns 1 and the single shape is the line on WALL.
        IO.File.WriteAllText(file, String.Join(vbCrLf, {
            "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER",
            "0", "LAYER", "2", "WALL", "70", "0", "62", "1", "6", "CONTINUOUS",
            "0", "LAYER", "2", "OFF", "70", "0", "62", "-1", "6", "CONTINUOUS",
            "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES",
            "0", "LINE", "8", "WALL", "10", "0", "20", "0", "11", "100", "21", "50",
            "0", "LINE", "8", "OFF", "10", "0", "20", "0", "11", "9", "21", "9",
            "0", "ENDSEC", "0", "EOF", ""}))
        Dim stream As New DirectDXFStream()
        Assert.True(stream.LoadFile(file, Nothing))
        Dim page As New SdoPage(New SdoRoot())
        Assert.Equal(1, New DirectDXFforPage().Load(page, Nothing, "", -1, stream, False, 0.0, 0.0))
        Dim line = page.Shapes.Cast(Of SdoShape).Single()
        Assert.Equal("WALL", line.Layer.Text)
        ' Vertex 1 is the end point written by group codes 11 and 21, here (100, 50).
        Assert.Equal(100.0, line.Vertexes.Item(1).X)
        Assert.Equal(50.0, line.Vertexes.Item(1).Y)
    End Sub

    <Fact>
    Public Sub CopyThenPaste_AddsTheSelectedShapes()
        Using form As New Form()
            Dim page = NewPage(form)
            ' Only the first shape, the line, is selected, so one shape is copied.
            page.Shapes.Cast(Of SdoShape).First().Select()
            page.Copy()
            Assert.True(page.CanPaste())
            Assert.True(page.Paste())
            Assert.Equal(SdoActionModes.貼り付け, page.ActionMode)
            ' The copy lands where the user clicks.
            Dim click As New MouseEventArgs(MouseButtons.Left, 1, 200, 150, 0)
            ' The handlers are called directly with a client point of (200, 150); the move comes
            ' first, then the down and up that place the pasted copy, giving three shapes.
            page._windowPictureBox_MouseMove(Nothing, click)
            page._windowPictureBox_MouseDown(Nothing, click)
            page._windowPictureBox_MouseUp(Nothing, click)
            Assert.Equal(3, page.Shapes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteUndoRedo_RestoresAndRemovesTheShape()
        Using form As New Form()
            Dim page = NewPage(form)
            ' NewPage adds two shapes, yet nothing can be undone, so adding shapes through
            ' page.Shapes records no undo step.
            Assert.False(page.CanUndo())
            page.Shapes.Cast(Of SdoShape).First().Select()
            page.Delete()
            Assert.Equal(1, page.Shapes.Count)
            page.Undo()
            Assert.Equal(2, page.Shapes.Count)
            Assert.True(page.CanRedo())
            page.Redo()
            Assert.Equal(1, page.Shapes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub GroupAndUnGroup_AreUndoneStepByStep()
        Using form As New Form()
            Dim page = NewPage(form)
            page.SelectAll()
            page.SetGroup()
            ' SetGroup adds one group shape that holds the keys of the two selected shapes.
            Dim group = page.Shapes.Cast(Of SdoShape).Single(Function(sh) sh.ShapeType = SdoShapeTypes.グループ)
            Assert.Equal(2, group.ChildShapeKeys.Count)
            page.UnGroup()
            ' The count is back to two, so UnGroup removes the group shape and leaves its two
            ' children.
            Assert.Equal(2, page.Shapes.Count)
            page.Undo()
            ' Undoing UnGroup gives the two children their parent again; a ParentShapeKey of -1
            ' means no parent.
            Assert.Equal(2, page.Shapes.Cast(Of SdoShape).Count(Function(sh) sh.ParentShapeKey <> -1))
            page.Undo()
            ' The second Undo takes back SetGroup, so the same two shapes remain with no parent.
            Assert.Equal(2, page.Shapes.Count)
            Assert.All(page.Shapes.Cast(Of SdoShape), Sub(sh) Assert.Equal(-1, sh.ParentShapeKey))
        End Using
    End Sub

    <Fact>
    Public Sub PaperWorldSize_FollowsPaperOrientationAndCustomSize()
        Dim page As New SdoPage(New SdoRoot())
        ' A new page's paper is 297 by 210 with a scale of 50, so its world size is 14850 by
        ' 10500.
        Assert.Equal(New SdoSize(297 * 50, 210 * 50), page.PaperWorldSize)
        page.PaperOrientation = SdoPaperOrientations.Portrait
        Assert.Equal(New Size(210, 297), page.PaperSize)
        page.PaperKey = SdoPaperKeys.Original
        page.PaperOriginalSize = New Size(100, 40)
        ' A custom size is kept as given under Portrait, and the next assert shows it swapped to
        ' 40 by 100 under Landscape.
        Assert.Equal(New Size(100, 40), page.PaperSize)
        page.PaperOrientation = SdoPaperOrientations.Landscape
        Assert.Equal(New Size(40, 100), page.PaperSize)
    End Sub

    <Fact>
    Public Sub DrawToPrintSurface_PaintsTheShapes()
        Dim page As New SdoPage(New SdoRoot())
        page.Shapes.AddLine(0, 0, 100, 100)
        Using bmp As New Bitmap(100, 100), g = Graphics.FromImage(bmp)
            g.Clear(Color.White)
            ' A 100 by 100 pixel surface showing a world 100 by 100 whose left-top is (0, 100)
            ' gives one pixel per unit with Y pointing up. Pixel (50, 50) is world (50, 50), on
            ' the diagonal; pixel (20, 20) is world (20, 80), off it.
            Dim device As New SdoDevice(New SdoDeviceSurface(g, New SizeF(100, 100)), False)
            device.ViewWorldSize = New SdoSize(100, 100)
            device.ViewWorldLeftTop = New SdoPoint(0, 100)
            Dim args As New SdoShapeDrawArgs(device)
            ' Print mode is on and paper and grid drawing are off, so only the shapes paint over
            ' the white background.
            args.PrintMode = True
            args.PaperColorRightDarkMode = SdoColorRightDarkModes.Light
            args.PaperDraw = False
            args.GridDraw = False
            page.Draw(args)
            Assert.NotEqual(Color.White.ToArgb(), bmp.GetPixel(50, 50).ToArgb())
            Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(20, 20).ToArgb())
        End Using
    End Sub

    ' Rubber-band selection: an outline-only rectangle is hit on its edge, not inside; a filled one
    ' anywhere inside; shapes on a locked or hidden layer are never taken.
    <Fact>
    Public Sub SelectAddRect_HitsOutlinesOnTheirEdgesAndSkipsLockedOrHiddenLayers()
        Using form As New Form()
            Dim page = NewPage(form)
            Dim rect = page.Shapes.Cast(Of SdoShape).Last()
            ' The rectangle spans (10, 10) to (60, 40). inside surrounds its centre (35, 25)
            ' without touching an edge, while onEdge straddles the left edge x = 10 at y = 30.
            Dim inside As New SdoRectRegion(33, 23, 37, 27)
            Dim onEdge As New SdoRectRegion(8, 28, 12, 32)
            Assert.Equal(0, page.SelectAddRect(inside))
            Assert.Equal(1, page.SelectAddRect(onEdge))
            Assert.True(page.Selection.Contains(rect))
            page.Selection.Clear()
            rect.FillDraw = True
            Assert.Equal(1, page.SelectAddRect(inside))
            page.Selection.Clear()
            ' Enabled set to False is the locked case and Visible set to False the hidden one;
            ' each on its own keeps the shape out of the rubber band.
            rect.Layer.Enabled = False
            Assert.Equal(0, page.SelectAddRect(onEdge))
            rect.Layer.Enabled = True
            rect.Layer.Visible = False
            Assert.Equal(0, page.SelectAddRect(onEdge))
            Assert.Null(page.Shapes.HitTest(New SdoPoint(35, 25)))
        End Using
    End Sub

    ' The undo chain keeps at most MaxUndoCount steps (the oldest is dropped), and a new action
    ' after an undo drops the redo chain.
    <Fact>
    Public Sub UndoBuffer_KeepsMaxUndoCountStepsAndANewActionDropsRedo()
        Using form As New Form()
            Dim page = NewPage(form)
            ' With this third line the page holds three shapes, and the loop deletes one each pass
            ' until none remain.
            page.Shapes.AddLine(0, 100, 100, 100)
            page.UndoBuffers.MaxUndoCount = 2
            For i = 1 To 3
                page.Selection.Clear()
                page.Shapes.Cast(Of SdoShape).First().Select()
                page.Delete()
            Next
            Assert.Equal(0, page.Shapes.Count)
            page.Undo()
            ' Only two of the three deletes are kept, so two undos bring back two shapes and the
            ' first delete cannot be undone.
            page.Undo()
            Assert.False(page.CanUndo())
            Assert.Equal(2, page.Shapes.Count)
            Assert.True(page.CanRedo())
            page.Selection.Clear()
            page.Shapes.Cast(Of SdoShape).First().Select()
            page.Delete()
            Assert.False(page.CanRedo())
            Assert.True(page.CanUndo())
        End Using
    End Sub

    ' An MTEXT's codes are read as the exporter writes them (ProcessesMultiText): \P is a line
    ' break, \\ and \{ \} stand for the characters, \C...; is dropped; the letters after the
    ' backslash are not shown. A code without its ; takes the rest of the text.
    <Fact>
    Public Sub DxfImport_MTextCodesBecomeTheirCharacters()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dxf")
        ' Traced through the first MTEXT: A\\B\{x\} becomes A\B{x}, \P becomes vbCrLf, and \C1;
        ' vanishes, leaving "Two red". In the second, \H has no ; and swallows the "2", leaving
        ' "cut".
        IO.File.WriteAllText(file, String.Join(vbCrLf, {
            "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER",
            "0", "LAYER", "2", "WALL", "70", "0", "62", "1", "6", "CONTINUOUS",
            "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES",
            "0", "MTEXT", "8", "WALL", "10", "0", "20", "0", "40", "10", "71", "1", "72", "1", "1", "A\\B\{x\}\PTwo \C1;red",
            "0", "MTEXT", "8", "WALL", "10", "0", "20", "0", "40", "10", "71", "1", "72", "1", "1", "cut\H2",
            "0", "ENDSEC", "0", "EOF", ""}))
        Dim stream As New DirectDXFStream()
        Assert.True(stream.LoadFile(file, Nothing))
        Dim page As New SdoPage(New SdoRoot())
        Assert.Equal(2, New DirectDXFforPage().Load(page, Nothing, "", -1, stream, False, 0.0, 0.0))
        Assert.Equal({"A\B{x}" & vbCrLf & "Two red", "cut"}, page.Shapes.Cast(Of SdoTextShape).Select(Function(t) t.Text))
    End Sub

    ' A file cut off after a group code is not a DXF: the load fails with the reader's message
    ' and keeps no file name.
    <Fact>
    Public Sub DxfLoadFile_ThrowsOnATruncatedFile()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dxf")
        ' The text ends on group code 8 with no value line after it.
        IO.File.WriteAllText(file, String.Join(vbCrLf, {"0", "SECTION", "2", "ENTITIES", "0", "LINE", "8"}))
        Dim stream As New DirectDXFStream()
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() stream.LoadFile(file, Nothing))
        Assert.Equal("DXFファイルとして読み込めません。", ex.Message)
        Assert.Equal("", stream.LoadFileName)
    End Sub

    ' Importing onto an existing layer replaces its shapes; a new layer that gets only entities
    ' the importer does not know is removed again.
    <Fact>
    Public Sub DxfImport_ReplacesAReusedLayerAndDropsLayersLeftEmpty()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dxf")
        ' The LINE on WALL is the only entity the importer takes; the 3DSOLID is the only entity
        ' on SOLIDS.
        IO.File.WriteAllText(file, String.Join(vbCrLf, {
            "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER",
            "0", "LAYER", "2", "WALL", "70", "0", "62", "1", "6", "CONTINUOUS",
            "0", "LAYER", "2", "SOLIDS", "70", "0", "62", "2", "6", "CONTINUOUS",
            "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES",
            "0", "LINE", "8", "WALL", "10", "0", "20", "0", "11", "100", "21", "50",
            "0", "3DSOLID", "8", "SOLIDS", "70", "1",
            "0", "ENDSEC", "0", "EOF", ""}))
        Dim stream As New DirectDXFStream()
        Assert.True(stream.LoadFile(file, Nothing))
        Dim page As New SdoPage(New SdoRoot())
        Dim wall = page.Layers.Add(5, "WALL")
        wall.Background = True
        page.Shapes.AddLine(0, 0, 7, 7, 5)
        page.Shapes.AddLine(0, 0, 8, 8, 5)
        ' WALL is already on the page with key 5 and two lines; after Load the one imported line
        ' is the page's single shape, on that same layer object.
        Assert.Equal(1, New DirectDXFforPage().Load(page, Nothing, "", -1, stream, False, 0.0, 0.0))
        Dim line = page.Shapes.Cast(Of SdoShape).Single()
        Assert.Same(wall, line.Layer)
        Assert.Equal(100.0, line.Vertexes.Item(1).X)
        Assert.Null(page.Layers.ItemOfText("SOLIDS", True))
    End Sub

    ' A page saved with another paper reads back with that paper, orientation and scale.
    <Fact>
    Public Sub LoadXml_TakesThePaperOfTheSavedPage()
        Using form As New Form()
            Dim page = NewPage(form)
            page.PaperKey = SdoPaperKeys.A3
            page.PaperOrientation = SdoPaperOrientations.Portrait
            ' A3 portrait is 297 by 420, and with a scale of 20 its world size is 5940 by 8400.
            page.PaperScale = 20
            Dim doc As New XmlDocument()
            doc.LoadXml(Xml(page))
            Dim page2 As New SdoPage(New SdoRoot())
            page2.LoadXml(doc.DocumentElement, New SdoReadXmlIOArgs(Path.GetTempPath()))
            Assert.Equal(SdoPaperKeys.A3, page2.PaperKey)
            Assert.Equal(New Size(297, 420), page2.PaperSize)
            Assert.Equal(New SdoSize(297 * 20, 420 * 20), page2.PaperWorldSize)
        End Using
    End Sub

    ' A picture larger than one tile is cut into 1024-pixel tiles that join again without seams,
    ' as a background image (SdoDivideImage.FromImage, Shapes.AddImage); its tiles are saved as
    ' files beside the page XML, read back, and drawn by the page.
    <Fact>
    Public Sub DivideImage_TilesSaveLoadAndDrawTheWholePicture()
        Dim colors = {Color.Red, Color.Lime, Color.Blue, Color.Yellow}
        Dim source As New Bitmap(1100, 1100)
        Using g = Graphics.FromImage(source)
            For i = 0 To 3
                ' Four 1024-pixel squares, clipped to 1100: red at the top left, lime right of x
                ' 1024, blue below y 1024, yellow at the bottom right, so a 1024-pixel tiling
                ' gives 2 by 2 tiles.
                g.FillRectangle(New SolidBrush(colors(i)), If(i Mod 2 = 0, 0, 1024), If(i < 2, 0, 1024), 1024, 1024)
            Next
        End Using
        Dim divide = SdoDivideImage.FromImage(source)
        Assert.Equal(4, divide.Items.Count)
        Dim page As New SdoPage(New SdoRoot())
        page.Shapes.AddImage(New SdoPoint(0, 0), divide)
        ' A unique folder holds the tiles written beside the page XML, and the same folder is
        ' given to the read arguments.
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Dim sb As New StringBuilder()
        Using w = XmlWriter.Create(sb)
            w.WriteStartElement("Page")
            page.WriteXml(w, New SdoWriteXmlIOArgs(folder))
            w.WriteEndElement()
        End Using
        Dim doc As New XmlDocument()
        doc.LoadXml(sb.ToString())
        Dim page2 As New SdoPage(New SdoRoot())
        page2.LoadXml(doc.DocumentElement, New SdoReadXmlIOArgs(folder))
        Dim loaded = DirectCast(page2.Shapes.Cast(Of SdoShape).Single(), SdoImageShape).DivideImage
        ' Points on both sides of the 1024 seam, and the far corner, pick out each colour; a
        ' shifted or stretched tile would change one of them.
        Dim corners = {New Point(1020, 1020), New Point(1027, 1020), New Point(1020, 1027), New Point(1099, 1099)}
        Using whole = DirectCast(loaded.ToOneImage(), Bitmap)
            Assert.Equal(New Size(1100, 1100), whole.Size)
            Assert.Equal(colors.Select(Function(c) c.ToArgb()), corners.Select(Function(c) whole.GetPixel(c.X, c.Y).ToArgb()))
        End Using
        Using bmp As New Bitmap(110, 110), g = Graphics.FromImage(bmp)
            Dim device As New SdoDevice(New SdoDeviceSurface(g, New SizeF(110, 110)), False)
            ' 110 pixels show 1100 world units, 10 per pixel, with Y up: pixel (50, 50) is world
            ' (500, 600) in the red quarter, and pixel (106, 106) is world (1060, 40) in the
            ' yellow one.
            device.ViewWorldSize = New SdoSize(1100, 1100)
            device.ViewWorldLeftTop = New SdoPoint(0, 1100)
            Dim args As New SdoShapeDrawArgs(device)
            args.PrintMode = True
            args.PaperDraw = False
            args.GridDraw = False
            page2.Draw(args)
            ' The world's Y axis points up: the picture's top rows are drawn at the top.
            Assert.Equal(colors.Select(Function(c) c.ToArgb()),
                {New Point(50, 50), New Point(106, 50), New Point(50, 106), New Point(106, 106)}.Select(Function(c) bmp.GetPixel(c.X, c.Y).ToArgb()))
        End Using
    End Sub

    ' An image shape's PNG side file that cannot be written (its path is taken by a folder) makes
    ' the page write fail, so a save does not go on to write XML that names a missing file.
    <Fact>
    Public Sub ImageShape_UnwritableSideFileFailsTheWrite()
        Dim page As New SdoPage(New SdoRoot())
        page.Shapes.AddImage(New SdoPoint(0, 0), New SdoSize(40, 30), New Bitmap(4, 3))
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The side file's path is folder\ShapeData.Files\Image1.png; making it a directory means
        ' the PNG cannot be written there.
        Directory.CreateDirectory(Path.Combine(folder, "ShapeData.Files", "Image1.png"))
        Assert.ThrowsAny(Of Exception)(
            Sub()
                Using w = XmlWriter.Create(New StringBuilder())
                    w.WriteStartElement("Page")
                    page.WriteXml(w, New SdoWriteXmlIOArgs(folder))
                    w.WriteEndElement()
                End Using
            End Sub)
    End Sub

    ' A closed LWPOLYLINE with a bulge is cut into lines and arcs; its closing side is one of them.
    ' A TEXT's box is as high as its font (20 units), so its right-top alignment point is its corner.
    <Fact>
    Public Sub DxfImport_ClosedBulgedLwPolylineAndAlignedText()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dxf")
        IO.File.WriteAllText(file, String.Join(vbCrLf, {
            "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER",
            "0", "LAYER", "2", "WALL", "70", "0", "62", "1", "6", "CONTINUOUS",
            "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES",
            "0", "LWPOLYLINE", "8", "WALL", "90", "4", "70", "1", "10", "0", "20", "0", "10", "100", "20", "0", "42", "1",
            "10", "100", "20", "100", "10", "0", "20", "100",
            "0", "TEXT", "8", "WALL", "10", "600", "20", "800", "11", "600", "21", "800", "40", "20", "1", "RightTop", "72", "2", "73", "3",
            "0", "ENDSEC", "0", "EOF", ""}))
        Dim stream As New DirectDXFStream()
        stream.LoadFile(file, Nothing)
        Dim page As New SdoPage(New SdoRoot())
        Assert.Equal(5, New DirectDXFforPage().Load(page, Nothing, "", -1, stream, False, 0.0, 0.0))
        Dim closing = page.Shapes.Cast(Of SdoShape).ElementAt(3)
        Assert.Equal({0.0, 100.0, 0.0, 0.0}, {closing.Vertexes.Item(0).X, closing.Vertexes.Item(0).Y, closing.Vertexes.Item(1).X, closing.Vertexes.Item(1).Y})
        Dim box = page.Shapes.OfType(Of SdoTextShape).Single().RectRegion
        Assert.Equal({600.0, 800.0}, {box.X2, box.Y2})
        Assert.InRange(box.Y2 - box.Y1, 20.0, 30.0)
    End Sub

    ' A picture one tile wide (3 x 1100 pixels) comes back whole from its tiles.
    <Fact>
    Public Sub DivideImage_OneTileWidePictureJoinsUnsqueezed()
        Dim source As New Bitmap(3, 1100)
        For y = 0 To 1099
            ' Each row of column 1 gets its own colour, e.g. y = 1099 gives red 75 and green 4, so
            ' a squeezed or shifted join would change a pixel.
            source.SetPixel(1, y, Color.FromArgb(255, y Mod 256, y \ 256, 0))
        Next
        Using whole = DirectCast(SdoDivideImage.FromImage(source).ToOneImage(), Bitmap)
            Assert.All(Enumerable.Range(0, 1100), Sub(y) Assert.Equal(source.GetPixel(1, y), whole.GetPixel(1, y)))
        End Using
    End Sub

    ' A file that opens with a 999 comment, as some exporters write one, loads its entities.
    <Fact>
    Public Sub DxfImport_ReadsAFileThatOpensWithAComment()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dxf")
        IO.File.WriteAllText(file, String.Join(vbCrLf, {
            "999", "written by an exporter",
            "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER",
            "0", "LAYER", "2", "WALL", "70", "0", "62", "1", "6", "CONTINUOUS",
            "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES",
            "0", "LINE", "8", "WALL", "10", "0", "20", "0", "11", "100", "21", "50",
            "0", "ENDSEC", "0", "EOF", ""}))
        Dim stream As New DirectDXFStream()
        Assert.True(stream.LoadFile(file, Nothing))
        Dim page As New SdoPage(New SdoRoot())
        Assert.Equal(1, New DirectDXFforPage().Load(page, Nothing, "", -1, stream, False, 0.0, 0.0))
    End Sub

    ' An IMAGE without group 340, as Append writes one when handles are off, names no picture:
    ' it adds no shape, and the rest of the file loads.
    <Fact>
    Public Sub DxfImport_ImageWithoutAHandleLeavesTheRestLoaded()
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dxf")
        IO.File.WriteAllText(file, String.Join(vbCrLf, {
            "0", "SECTION", "2", "TABLES", "0", "TABLE", "2", "LAYER",
            "0", "LAYER", "2", "WALL", "70", "0", "62", "1", "6", "CONTINUOUS",
            "0", "ENDTAB", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES",
            "0", "LINE", "8", "WALL", "10", "0", "20", "0", "11", "100", "21", "50",
            "0", "IMAGE", "8", "WALL", "10", "0", "20", "0", "11", "1", "21", "0", "12", "0", "22", "1", "13", "4", "23", "2", "70", "15",
            "0", "ENDSEC",
            "0", "SECTION", "2", "OBJECTS",
            "0", "IMAGEDEF", "90", "0", "1", "Plan.files\Image1.png", "10", "4", "20", "2",
            "0", "ENDSEC", "0", "EOF", ""}))
        Dim stream As New DirectDXFStream()
        Assert.True(stream.LoadFile(file, Nothing))
        Dim page As New SdoPage(New SdoRoot())
        Assert.Equal(1, New DirectDXFforPage().Load(page, Nothing, "", -1, stream, False, 0.0, 0.0))
        Assert.IsType(Of SdoLineShape)(page.Shapes.Cast(Of SdoShape).Single())
    End Sub

    ' A 2007 or later drawing read from a stream is read again as UTF-8 from the same stream.
    <Fact>
    Public Sub DxfLoadFile_ReadsALaterVersionFromAStream()
        Dim text = String.Join(vbCrLf, {
            "0", "SECTION", "2", "HEADER", "9", "$ACADVER", "1", "AC1021", "0", "ENDSEC",
            "0", "SECTION", "2", "ENTITIES",
            "0", "LINE", "8", "WALL", "10", "0", "20", "0", "11", "100", "21", "50",
            "0", "ENDSEC", "0", "EOF", ""})
        Using data As New MemoryStream(Encoding.UTF8.GetBytes(text))
            Dim stream As New DirectDXFStream()
            Assert.True(stream.LoadFile(data, Nothing))
            Assert.Single(stream.Items.GetItemListOfName("LINE"))
        End Using
    End Sub

    ' Redo of a picture's flip shows it flipped again.
    <Fact>
    Public Sub FlipImageUndoRedo_KeepsTheFlip()
        Using form As New Form()
            Dim page = NewPage(form)
            Dim image = DirectCast(page.Shapes.AddImage(New SdoPoint(0, 0), SdoDivideImage.FromImage(New Bitmap(4, 2))), SdoImageShape)
            image.Select()
            ' The flip is done on the selected image through the page, so it records a step that
            ' Undo and Redo replay.
            page.FlipShpaeHorizontal()
            Assert.True(image.IsReverseHorizon)
            page.Undo()
            Assert.False(image.IsReverseHorizon)
            page.Redo()
            Assert.True(image.IsReverseHorizon)
        End Using
    End Sub

    ' A text value's left margin, as the system drawing sets it to line up columns, and the
    ' leader's arrow size come back with their fractions when a saved page is opened.
    <Fact>
    Public Sub WriteXmlThenLoadXml_KeepsFractionalTextMarginAndArrowSize()
        Using form As New Form()
            Dim page = NewPage(form)
            Dim text = page.Shapes.AddText(20, 20, "12.5 kW", -1)
            ' 3.25 and 2.5 are exact binary fractions, so the asserts compare without a precision;
            ' the trailing ! makes 2.5 a Single.
            text.TextMarginLeft = 3.25
            text.TextDrawerLineSize = 2.5!
            Dim doc As New XmlDocument()
            doc.LoadXml(Xml(page))
            Dim page2 As New SdoPage(page.Root)
            page2.LoadXml(doc.DocumentElement, New SdoReadXmlIOArgs(Path.GetTempPath()))
            Dim text2 = page2.Shapes.OfType(Of SdoTextShape).Single()
            Assert.Equal(3.25, text2.TextMarginLeft)
            Assert.Equal(2.5!, text2.TextDrawerLineSize)
        End Using
    End Sub

End Class
