' Exercises CadPageData, the Teigha drawing that SdoPage shapes are exported into, by round trips:
' shapes from a page are added, saved as DXF or DWG to a unique temp file, and loaded into a fresh
' CadPageData. CadPageConverter then groups the loaded entities by layer or turns them back into
' page shapes. Each CadPageData sits in its own Using block, so the writer is disposed before the
' file is read back. Snap point search, and a failed load leaving the earlier drawing in place,
' are checked as well.
Imports System.IO
Imports Belnedex.DrawingObjects
Imports Teigha.DatabaseServices

Public Class CadPageDataTests

    Private Shared Function TempFile(extension As String) As String
        ' The "N" format gives 32 hex digits without hyphens, so each call names a new path; no
        ' file is created here.
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & extension)
    End Function

    ' A page with a line on layer "Walls", a circle, an arc, a rectangle and a text on the default layer.
    Private Shared Function NewPage() As SdoPage
        Dim page As New SdoPage(New SdoRoot())
        ' Layer key 5 is passed only to AddLine, so the line alone goes on "Walls" and the other
        ' four shapes take the page's default layer, whose name the first test reads from the last
        ' shape.
        page.Layers.Add(5, "Walls")
        page.Shapes.AddLine(0, 0, 100, 50, 5)
        page.Shapes.AddCircle(50, 50, 10)
        page.Shapes.AddArc(New SdoPoint(0, 0), 20, 0, Math.PI / 2)
        page.Shapes.AddRectangle(New SdoPoint(10, 10), New SdoPoint(60, 40))
        page.Shapes.AddText(5, 70, "Room")
        Return page
    End Function

    ' The AutoCAD export path of the dialogs: AddShapes, SetView, SaveFile; then read back.
    <Fact>
    Public Sub AddShapesAndSaveFile_WritesAFileThatReadsBackWithThePageShapes()
        Dim page = NewPage()
        Dim file = TempFile(".dxf")
        Using cadData As New CadPageData()
            ' The images folder is named after the drawing, e.g. abc.Images beside abc.dxf;
            ' AddShapes takes it even when the page holds no image.
            cadData.AddShapes(page, Path.ChangeExtension(file, ".Images"))
            Dim rect = page.Shapes.GetAllRangeRect
            ' The view is centred on the bounding rectangle of all shapes and made 5% larger; the
            ' end of the test reads this width back from the file's current viewport.
            cadData.LayoutSelecter.ModelLayout.SetView(rect.Center, rect.Width * 1.05, rect.Height * 1.05)
            cadData.SaveFile(file, CadPageData.FileFormats.Dxf, CadPageData.FileVersions.R2000, True)
        End Using

        Using loaded As New CadPageData()
            loaded.LoadFile(file)
            Dim byLayer = CadPageConverter.GetAllEntityInfoDictionary(loaded)
            Dim general = page.Shapes.Cast(Of SdoShape).Last().Layer.Text
            ' Comparing arrays also checks the order of the keys: "Walls" comes before the default
            ' layer.
            Assert.Equal({"Walls", general}, byLayer.Keys.ToArray())
            Assert.Equal(4, byLayer(general).Count)

            Dim page2 As New SdoPage(New SdoRoot())
            ' Five entities go in, but the assert below expects four shapes: the rectangle returns
            ' as a polyline and the text adds none. The (0, 0) offset leaves coordinates as they
            ' were.
            Assert.True(CadPageConverter.ConvertShapes(page2, byLayer("Walls").Concat(byLayer(general)), New SdoPoint(0, 0)))
            Assert.Equal({SdoShapeTypes.線分, SdoShapeTypes.円, SdoShapeTypes.円弧, SdoShapeTypes.ポリライン},
                         page2.Shapes.Cast(Of SdoShape).Select(Function(s) s.ShapeType).ToArray())
            Dim line = page2.Shapes.Cast(Of SdoShape).First()
            Assert.Equal(100.0, line.WorkDatas.Item(1).X, 6)
            Assert.Equal("Walls", line.Layer.Text)

            ' The model view set before saving is kept in the file.
            Dim vp = DirectCast(loaded.Database.CurrentViewportTableRecordId.GetObject(OpenMode.ForRead), ViewportTableRecord)
            Assert.Equal(page.Shapes.GetAllRangeRect.Width * 1.05, vp.Width, 6)
        End Using
    End Sub

    ' A DWG request is written and read back as well (LoadFile takes any other extension as DWG);
    ' images go as files into the images folder.
    <Fact>
    Public Sub SaveFileAsDwg_ReadsBackWithImagesThroughToBytesAndFromBytes()
        Dim file = TempFile(".dwg")
        Dim images = Path.ChangeExtension(file, ".Images")
        Dim page = NewPage()
        ' A 4 by 2 pixel bitmap placed at (100, 0) with a world size of 20 by 10; the image's X
        ' axis length of 20 read back below comes from this width.
        page.Shapes.AddImage(New SdoPoint(100, 0), New SdoSize(20, 10), New Bitmap(4, 2))
        Using cadData As New CadPageData()
            cadData.AddShapes(page, images)
            cadData.SaveFile(file, CadPageData.FileFormats.Dwg, CadPageData.FileVersions.Sxf_MM_R24, False)
            Assert.Equal(file, cadData.FilePath)
        End Using
        Using loaded As New CadPageData()
            loaded.LoadFile(file)
            Dim model = DirectCast(loaded.Database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord)
            Dim image = model.Cast(Of ObjectId).Select(Function(id) id.GetObject(OpenMode.ForRead)).OfType(Of RasterImage).Single()
            Assert.Equal(20.0, image.Orientation.Xaxis.Length, 6)
            Assert.Equal(Path.Combine(images, "Image1.png"), DirectCast(image.ImageDefId.GetObject(OpenMode.ForRead), RasterImageDef).SourceFileName)
            Assert.True(IO.File.Exists(Path.Combine(images, "Image1.png")))
            ' Six entities are the five shapes of NewPage plus the image. The copy made from bytes
            ' has no FilePath, while the loaded drawing keeps its own.
            Using copy = CadPageData.FromBytes(loaded.ToBytes())
                Assert.Equal(6, CadPageConverter.GetAllEntityInfoDictionary(copy).Values.Sum(Function(l) l.Count))
                Assert.Equal(file, loaded.FilePath)
                Assert.Null(copy.FilePath)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub SearchSnapPoint_FindsTheNearestTipOrCrossingInsideTheRect()
        ' Two diagonals crossing at (50, 50). The first search rect holds only the tip (100, 100),
        ' the second only the crossing, and the second rect holds no tip at all, so the last
        ' search fails.
        Dim page As New SdoPage(New SdoRoot())
        page.Shapes.AddLine(0, 0, 100, 100)
        page.Shapes.AddLine(0, 100, 100, 0)
        Using cadData As New CadPageData()
            cadData.AddShapes(page, Path.GetTempPath())
            Dim found As SdoPoint
            Assert.True(cadData.SearchSnapPoint(New SdoPoint(90, 95), New SdoRectRegion(80, 80, 120, 120), CadPageData.SnapPointTypes.TipPoint, found))
            Assert.Equal(New SdoPoint(100, 100), found)
            Assert.True(cadData.SearchSnapPoint(New SdoPoint(45, 52), New SdoRectRegion(40, 40, 60, 60), CadPageData.SnapPointTypes.IntersectPoint, found))
            Assert.Equal(New SdoPoint(50, 50), found)
            ' Nothing to snap to inside the rect.
            Assert.False(cadData.SearchSnapPoint(New SdoPoint(45, 52), New SdoRectRegion(40, 40, 60, 60), CadPageData.SnapPointTypes.TipPoint, found))
        End Using
    End Sub

    ' A failed load (missing file, or a file that is not a drawing) throws the reader's error and
    ' keeps the drawing and file path loaded before.
    <Fact>
    Public Sub LoadFile_OfAMissingOrGarbledFileThrowsAndKeepsTheLoadedDrawing()
        Dim file = TempFile(".dxf")
        Using cadData As New CadPageData()
            cadData.AddShapes(NewPage(), Path.GetTempPath())
            cadData.SaveFile(file, CadPageData.FileFormats.Dxf, CadPageData.FileVersions.R2000, False)
        End Using
        Dim garbled = TempFile(".dwg")
        IO.File.WriteAllLines(garbled, {"this is", "not a drawing"})
        Using loaded As New CadPageData()
            loaded.LoadFile(file)
            ' TempFile only builds a name, so this path does not exist and Teigha reports
            ' FileNotFound.
            Dim missing = Assert.Throws(Of Teigha.Runtime.Exception)(Sub() loaded.LoadFile(TempFile(".dwg")))
            Assert.Equal(Teigha.Runtime.ErrorStatus.FileNotFound, missing.ErrorStatus)
            Assert.Throws(Of Teigha.Runtime.Exception)(Sub() loaded.LoadFile(garbled))
            Assert.Equal(file, loaded.FilePath)
            ' The five entities of NewPage are still there after both failed loads.
            Assert.Equal(5, CadPageConverter.GetAllEntityInfoDictionary(loaded).Values.Sum(Function(l) l.Count))
        End Using
    End Sub

End Class
