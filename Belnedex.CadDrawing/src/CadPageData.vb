' Holds one Teigha drawing database with three helpers built on it (CadPageLayoutSelecter,
' CadPageLayerSelecter, CadPageTextStyleSelecter). It loads and saves DWG/DXF files, serializes
' the drawing as DWG bytes, finds snap points, and turns the shapes of an SdoPage into CAD
' entities. SetDatabase is the one place the database is replaced: it disposes the old one, then
' rebuilds and reloads the three selecters so they always read the current database. SaveFile
' writes the selecters' state back through a committed transaction before writing the file.
' ToBytes and LoadBytes pass through a temp file by way of SaveFile and LoadFile. AddShapes
' creates layers, text styles, linetypes and image definitions as it needs them, all in one
' transaction that is committed after the loop, and then recomputes the drawing extents.
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Belnedex.DrawingObjects

''' <summary>
''' CADページのデータ(DWG/DXFの図面1枚)を表します
''' </summary>
<Serializable()>
Public Class CadPageData : Implements IDisposable, ISerializable

    ''' <summary>
    ''' SaveFile maps Dxf to SaveType.Dxf and every other value to SaveType.Dwg.
    ''' </summary>
    Public Enum FileFormats
        Dwg = 0
        Dxf = 1
    End Enum

    ''' <summary>
    ''' SaveFile maps these to DwgVersion: Latest to Current, R2000 to v15, Sxf_MM_R24 to v24.
    ''' </summary>
    Public Enum FileVersions
        Latest = 0
        R2000
        Sxf_MM_R24
    End Enum

    ''' <summary>
    ''' In SearchSnapPoint, TipPoint collects candidate points from each entity, and IntersectPoint
    ''' collects straight segments and intersects them in pairs.
    ''' </summary>
    Public Enum SnapPointTypes
        TipPoint = 0
        IntersectPoint
    End Enum

    ''' <summary>
    ''' Owned here: SetDatabase disposes the previous database and Dispose disposes this one, then
    ''' sets the field to Nothing.
    ''' </summary>
    Private _database As Database = Nothing
    ''' <summary>
    ''' SaveFile and LoadFile set this. ToBytes restores it afterwards and LoadBytes clears it, so a
    ''' temp file name is never left here.
    ''' </summary>
    Private _filePath As String = Nothing
    ''' <summary>
    ''' The three selecters are created with Me in SetDatabase and replaced each time the database
    ''' is.
    ''' </summary>
    Private _layoutSelecter As CadPageLayoutSelecter = Nothing
    Private _layerSelecter As CadPageLayerSelecter = Nothing
    Private _textStyleSelecter As CadPageTextStyleSelecter = Nothing
    ''' <summary>
    ''' Makes a second Dispose call do nothing.
    ''' </summary>
    Private _isDisposed As Boolean = False

    ''' <summary>
    ''' A new empty drawing with the default tables and layouts.
    ''' </summary>
    Public Sub New()
        ' SetDatabase is used here too, so the selecters are built and loaded from the new
        ' database.
        Me.SetDatabase(New Database(True, True))
    End Sub

    ''' <summary>
    ''' Serialized data carries the drawing as file bytes (see GetObjectData).
    ''' </summary>
    Protected Sub New(info As SerializationInfo, context As StreamingContext)
        ' The key must match GetObjectData. LoadBytes writes the bytes to a temp file and reads it
        ' as DWG, because a temp name never ends in .dxf.
        Me.LoadBytes(DirectCast(info.GetValue("CadPageData", GetType(Byte())), Byte()))
    End Sub

    Public Sub GetObjectData(info As SerializationInfo, context As StreamingContext) Implements ISerializable.GetObjectData
        ' ToBytes saves through SaveFile, so serializing also commits the selecters' updates into
        ' the database.
        info.AddValue("CadPageData", Me.ToBytes())
    End Sub

    ''' <summary>
    ''' Order: dispose the old database, assign the new one, create all three selecters, then load
    ''' each of them. The selecters get Me, so _database must already be the new database when Load
    ''' runs.
    ''' </summary>
    Private Sub SetDatabase(db As Database)
        If _database IsNot Nothing Then _database.Dispose()
        _database = db
        _layoutSelecter = New CadPageLayoutSelecter(Me)
        _layerSelecter = New CadPageLayerSelecter(Me)
        _textStyleSelecter = New CadPageTextStyleSelecter(Me)
        _layoutSelecter.Load()
        _layerSelecter.Load()
        _textStyleSelecter.Load()
    End Sub

    ''' <summary>
    ''' With disposing True, the selecters are disposed before the database they read. With False,
    ''' only the reference is dropped. Either way, _isDisposed stops a second run.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not _isDisposed Then
            If disposing Then
                _layoutSelecter.Dispose()
                _layerSelecter.Dispose()
                _textStyleSelecter.Dispose()
                _database.Dispose()
            End If
            _database = Nothing
            _isDisposed = True
        End If
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public ReadOnly Property Database As Database
        Get
            Return _database
        End Get
    End Property

    ''' <summary>
    ''' The file last loaded or saved; Nothing for a new drawing.
    ''' </summary>
    Public ReadOnly Property FilePath As String
        Get
            Return _filePath
        End Get
    End Property

    Public ReadOnly Property LayoutSelecter As CadPageLayoutSelecter
        Get
            Return _layoutSelecter
        End Get
    End Property

    Public ReadOnly Property LayerSelecter As CadPageLayerSelecter
        Get
            Return _layerSelecter
        End Get
    End Property

    Public ReadOnly Property TextStyleSelecter As CadPageTextStyleSelecter
        Get
            Return _textStyleSelecter
        End Get
    End Property

    Public ReadOnly Property ExtMin As SdoPoint
        Get
            ' These are the extents stored in the database, with Z dropped. AddShapes calls
            ' UpdateExt(True) so that they include added shapes.
            Return ToSdoPoint(_database.Extmin)
        End Get
    End Property

    Public ReadOnly Property ExtMax As SdoPoint
        Get
            Return ToSdoPoint(_database.Extmax)
        End Get
    End Property

    ''' <summary>
    ''' Z is dropped going to SdoPoint. ToPoint3d sets Z to 0, so every entity built here lies in
    ''' the XY plane.
    ''' </summary>
    Public Shared Function ToSdoPoint(p As Point3d) As SdoPoint
        Return New SdoPoint(p.X, p.Y)
    End Function

    Public Shared Function ToSdoPoint(p As Point2d) As SdoPoint
        Return New SdoPoint(p.X, p.Y)
    End Function

    Public Shared Function ToPoint2d(p As SdoPoint) As Point2d
        Return New Point2d(p.X, p.Y)
    End Function

    Public Shared Function ToPoint3d(p As SdoPoint) As Point3d
        Return New Point3d(p.X, p.Y, 0)
    End Function

    Public Function CreateTransaction() As CadPageTransaction
        ' Each call starts a new transaction on the database's manager. Callers end it with
        ' CommitTransaction.
        Return New CadPageTransaction(_database.TransactionManager.StartTransaction())
    End Function

    Public Sub CommitTransaction(ta As CadPageTransaction)
        ta.Commit()
    End Sub

#Region "File"
    ''' <summary>
    ''' Layouts, layers and text styles are written back before saving. isThumbnail asks for a
    ''' preview picture in the file.
    ''' </summary>
    Public Sub SaveFile(filePath As String, fileFormat As FileFormats, fileVersion As FileVersions, isThumbnail As Boolean)
        ' All three Update calls share one transaction, committed before SaveAs, so the file
        ' includes the selecters' state.
        Dim ta As CadPageTransaction = Me.CreateTransaction()
        _layoutSelecter.Update(ta)
        _layerSelecter.Update(ta)
        _textStyleSelecter.Update(ta)
        Me.CommitTransaction(ta)

        ' Latest matches no Case, so it keeps DwgVersion.Current.
        Dim saveType As SaveType = If(fileFormat = FileFormats.Dxf, SaveType.Dxf, SaveType.Dwg)
        Dim version As DwgVersion = DwgVersion.Current
        Select Case fileVersion
            Case FileVersions.R2000
                version = DwgVersion.v15
            Case FileVersions.Sxf_MM_R24
                version = DwgVersion.v24
        End Select
        _database.SaveAs(filePath, saveType, version, isThumbnail, 16)
        ' This is set only after SaveAs returns. If SaveAs throws, FilePath keeps its earlier
        ' value.
        _filePath = filePath
    End Sub

    ''' <summary>
    ''' Replaces the drawing with the file's. A .dxf name is read as DXF, any other as DWG.
    ''' </summary>
    Public Sub LoadFile(filePath As String)
        ' The file is read into a separate database, so a failed read leaves the current drawing
        ' and selecters untouched. The Catch disposes the partly read database and rethrows.
        Dim db As New Database(False, True)
        Try
            ' The extension test ignores case, so "plan.DXF" goes to DxfIn, while "plan.tmp" or a
            ' name with no extension goes to ReadDwgFile.
            If IO.Path.GetExtension(filePath).Equals(".dxf", StringComparison.OrdinalIgnoreCase) Then
                db.DxfIn(filePath, "")
            Else
                db.ReadDwgFile(filePath, FileOpenMode.OpenForReadAndAllShare, False, "")
            End If
        Catch
            db.Dispose()
            Throw
        End Try
        ' The swap happens only after a successful read, and it disposes the old database.
        Me.SetDatabase(db)
        _filePath = filePath
    End Sub

    ''' <summary>
    ''' The drawing as the bytes of a saved file.
    ''' </summary>
    Public Function ToBytes() As Byte()
        ' GetTempFileName creates an empty file, which SaveFile overwrites as latest-version DWG
        ' without a thumbnail. Because SaveFile records the temp path, Finally restores the
        ' earlier FilePath and deletes the temp file, whether or not the save succeeded.
        Dim tempFileName As String = IO.Path.GetTempFileName()
        Dim filePath As String = _filePath
        Try
            Me.SaveFile(tempFileName, FileFormats.Dwg, FileVersions.Latest, False)
            Return IO.File.ReadAllBytes(tempFileName)
        Finally
            _filePath = filePath
            IO.File.Delete(tempFileName)
        End Try
    End Function

    Public Shared Function FromBytes(bytes As Byte()) As CadPageData
        ' The default drawing built by New() is replaced right away by the loaded one; SetDatabase
        ' disposes it.
        Dim data As New CadPageData()
        data.LoadBytes(bytes)
        Return data
    End Function

    ''' <summary>
    ''' The bytes must hold DWG, since the ".tmp" name sends LoadFile to ReadDwgFile. FilePath is
    ''' cleared because LoadFile recorded the temp path. If loading throws, the current drawing
    ''' stays and the temp file is still deleted.
    ''' </summary>
    Private Sub LoadBytes(bytes As Byte())
        Dim tempFileName As String = IO.Path.GetTempFileName()
        Try
            IO.File.WriteAllBytes(tempFileName, bytes)
            Me.LoadFile(tempFileName)
            _filePath = Nothing
        Finally
            IO.File.Delete(tempFileName)
        End Try
    End Sub
#End Region

#Region "Snap"
    ''' <summary>
    ''' Looks in rect for the snap point nearest to searchPoint: end points, vertices and
    ''' centres (TipPoint), or crossings of straight segments (IntersectPoint).
    ''' </summary>
    Public Function SearchSnapPoint(searchPoint As SdoPoint, rect As SdoRectRegion, snapType As SnapPointTypes, ByRef foundPoint As SdoPoint) As Boolean
        ' bestDistance holds squared distances. Comparing squares picks the same nearest point
        ' without a square root.
        Dim found As Boolean = False
        Dim bestDistance As Double = Double.MaxValue
        Dim segments As New List(Of Point3d())
        Dim candidates As New List(Of Point3d)
        ' Only the current space is scanned, and the Using block disposes the opened record.
        Using modelSpace As BlockTableRecord = DirectCast(_database.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord)
            For Each id As ObjectId In modelSpace
                Dim ent As Entity = TryCast(id.GetObject(OpenMode.ForRead), Entity)
                ' An entity without bounds is skipped. The box test that follows is only a coarse
                ' filter: an entity kept here can still give points outside rect, and the loop
                ' below removes those.
                If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                Dim b As Extents3d = ent.Bounds.Value
                If b.MaxPoint.X < rect.X1 OrElse b.MinPoint.X > rect.X2 OrElse b.MaxPoint.Y < rect.Y1 OrElse b.MinPoint.Y > rect.Y2 Then Continue For
                If snapType = SnapPointTypes.TipPoint Then
                    AddTipPoints(ent, candidates)
                Else
                    AddSegments(ent, segments)
                End If
            Next
        End Using
        If snapType = SnapPointTypes.IntersectPoint Then
            ' Each unordered pair is tested once (i < j). For 3 segments the pairs are (0,1),
            ' (0,2) and (1,2), so the cost grows with the square of the segment count. Segments of
            ' the same exploded polyline are also paired, so its own corners are found.
            For i As Integer = 0 To segments.Count - 2
                For j As Integer = i + 1 To segments.Count - 1
                    Dim p As Point3d
                    If SegmentIntersection(segments(i), segments(j), p) Then candidates.Add(p)
                Next
            Next
        End If
        ' Because the comparison is strict, the first candidate wins a tie. foundPoint is written
        ' only when a point is found, so on False it keeps the caller's value.
        For Each p As Point3d In candidates
            ' If X1 is greater than X2 (or Y1 greater than Y2), every point fails this test and
            ' nothing is found.
            If p.X < rect.X1 OrElse p.X > rect.X2 OrElse p.Y < rect.Y1 OrElse p.Y > rect.Y2 Then Continue For
            ' Example: with searchPoint (0,0), the candidate (3,4) gives d = 25 and (1,1) gives d
            ' = 2, so (1,1) is chosen.
            Dim d As Double = (p.X - searchPoint.X) ^ 2 + (p.Y - searchPoint.Y) ^ 2
            If d < bestDistance Then
                bestDistance = d
                foundPoint = ToSdoPoint(p)
                found = True
            End If
        Next
        Return found
    End Function

    ''' <summary>
    ''' Polyline, Circle and Arc are all Curves, so they are tested before the general Curve branch.
    ''' A polyline gives only its vertices, a circle only its centre, an arc its centre and both
    ''' ends. Any other curve gives its start and end. Entities that are not curves add nothing.
    ''' </summary>
    Private Shared Sub AddTipPoints(ent As Entity, points As List(Of Point3d))
        If TypeOf ent Is Polyline Then
            Dim pl As Polyline = DirectCast(ent, Polyline)
            For i As Integer = 0 To pl.NumberOfVertices - 1
                points.Add(pl.GetPoint3dAt(i))
            Next
        ElseIf TypeOf ent Is Circle Then
            points.Add(DirectCast(ent, Circle).Center)
        ElseIf TypeOf ent Is Arc Then
            points.Add(DirectCast(ent, Arc).Center)
            points.Add(DirectCast(ent, Arc).StartPoint)
            points.Add(DirectCast(ent, Arc).EndPoint)
        ElseIf TypeOf ent Is Curve Then
            points.Add(DirectCast(ent, Curve).StartPoint)
            points.Add(DirectCast(ent, Curve).EndPoint)
        End If
    End Sub

    ''' <summary>
    ''' Only Line and Polyline give segments. A polyline is exploded and only the resulting Lines
    ''' are kept, so its arc segments are ignored.
    ''' </summary>
    Private Shared Sub AddSegments(ent As Entity, segments As List(Of Point3d()))
        If TypeOf ent Is Line Then
            segments.Add(New Point3d() {DirectCast(ent, Line).StartPoint, DirectCast(ent, Line).EndPoint})
        ElseIf TypeOf ent Is Polyline Then
            Dim parts As New DBObjectCollection
            ent.Explode(parts)
            For Each part As DBObject In parts
                If TypeOf part Is Line Then segments.Add(New Point3d() {DirectCast(part, Line).StartPoint, DirectCast(part, Line).EndPoint})
            Next
        End If
    End Sub

    ''' <summary>
    ''' Solves s1(0) + t·d1 = s2(0) + u·d2 in XY, where den is the cross product of the two
    ''' directions. Parallel, collinear or zero-length segments give den near 0 and return False.
    ''' Example: s1 (0,0)-(2,0) and s2 (1,-1)-(1,1) give den = 4, t = 0.5 and u = 0.5, so p = (1,0).
    ''' </summary>
    Private Shared Function SegmentIntersection(s1 As Point3d(), s2 As Point3d(), ByRef p As Point3d) As Boolean
        Dim d1x As Double = s1(1).X - s1(0).X, d1y As Double = s1(1).Y - s1(0).Y
        Dim d2x As Double = s2(1).X - s2(0).X, d2y As Double = s2(1).Y - s2(0).Y
        Dim den As Double = d1x * d2y - d1y * d2x
        If Math.Abs(den) < 0.000000000001 Then Return False
        Dim t As Double = ((s2(0).X - s1(0).X) * d2y - (s2(0).Y - s1(0).Y) * d2x) / den
        Dim u As Double = ((s2(0).X - s1(0).X) * d1y - (s2(0).Y - s1(0).Y) * d1x) / den
        ' t and u within 0..1 put the crossing on both segments, end points included.
        If t < 0 OrElse t > 1 OrElse u < 0 OrElse u > 1 Then Return False
        p = New Point3d(s1(0).X + d1x * t, s1(0).Y + d1y * t, 0)
        Return True
    End Function
#End Region

#Region "AddShapes"
    ''' <summary>
    ''' Adds the page's shapes to the model space, each on a layer named after its page layer:
    ''' lines, arcs and circles as such, rectangles, ellipses, polylines, splines and regions as
    ''' polylines through their work points (a shape's ConstantWidth is the polyline's, and a line
    ''' with one is written as a polyline), texts as multiline texts and images as raster images
    ''' whose files are written into imagesFolderPath. Other shape types are not written. A page
    ''' layer's colour is its CAD layer's, and the shapes on it take that colour (ByLayer), as the
    ''' page draws them before their own.
    ''' </summary>
    Public Sub AddShapes(page As SdoPage, imagesFolderPath As String)
        ' All shapes go through this one transaction, which is committed only after the loop.
        Dim ta As CadPageTransaction = Me.CreateTransaction()
        ' Caches the CAD layer name for each SdoLayer object, so GetLayerName runs once per page
        ' layer.
        Dim layerNames As New Dictionary(Of SdoLayer, String)
        ' This counts every image shape, including those with no Image. If the second image shape
        ' has none, no Image2.png is written and the next file is Image3.png.
        Dim imageCount As Integer = 0
        Using modelSpace As BlockTableRecord = DirectCast(ta.Ta.GetObject(_database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each shape As SdoShape In page.Shapes
                Dim ent As Entity = Nothing
                Select Case shape.ShapeType
                    Case SdoShapeTypes.線分
                        ' Items 0 and 1 of WorkDatas are the line's ends. With a width, the line
                        ' becomes an open polyline through all work points. The CType gives both
                        ' branches of If the common type Entity.
                        ent = If(shape.ConstantWidth > 0, ToPolyline(shape.WorkDatas, False), CType(New Line(ToPoint3d(shape.WorkDatas.Item(0)), ToPoint3d(shape.WorkDatas.Item(1))), Entity))
                    Case SdoShapeTypes.円弧
                        ent = New Arc(ToPoint3d(shape.Center), shape.Radius, CType(shape, SdoArcShape).StartAngle, CType(shape, SdoArcShape).EndAngle)
                    Case SdoShapeTypes.円
                        ent = New Circle(ToPoint3d(shape.Center), Vector3d.ZAxis, shape.Radius)
                    Case SdoShapeTypes.楕円, SdoShapeTypes.長方形, SdoShapeTypes.領域
                        ' These always become closed polylines through their work points with zero
                        ' bulge, whatever shape.Closed says.
                        ent = ToPolyline(shape.WorkDatas, True)
                    Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン, SdoShapeTypes.スプライン
                        ent = ToPolyline(shape.WorkDatas, shape.Closed)
                    Case SdoShapeTypes.テキスト
                        ent = Me.ToMText(CType(shape, SdoTextShape), ta)
                    Case SdoShapeTypes.イメージ
                        imageCount += 1
                        ent = Me.ToRasterImage(CType(shape, SdoImageShape), imagesFolderPath, imageCount, ta)
                End Select
                ' Nothing comes from a shape type with no Case, or from an image shape without an
                ' Image.
                If ent Is Nothing Then Continue For
                ' Every polyline takes the shape's width, so shapes with width 0 get 0.
                If TypeOf ent Is Polyline Then DirectCast(ent, Polyline).ConstantWidth = shape.ConstantWidth

                If Not layerNames.ContainsKey(shape.Layer) Then layerNames.Add(shape.Layer, Me.GetLayerName(shape.Layer, ta))
                ent.Layer = layerNames(shape.Layer)
                ' MText gets its colour in ToMText. Other entities get the nearest colour index to
                ' LineColor and a linetype from the shape's dash style.
                If Not TypeOf ent Is MText Then
                    ent.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CShort(CadColor.GetNearColorIndex(shape.LineColor)))
                    ent.Linetype = Me.GetLinetypeName(shape.LineStyle, ta)
                End If
                ' This replaces any colour set above, MText's included, whenever the page layer
                ' has a DrawColor.
                If Not SdoTools.IsColorEmpty(shape.Layer.DrawColor) Then ent.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByLayer, 256)
                ' The entity is appended first and then registered with the transaction, which
                ' then owns it.
                modelSpace.AppendEntity(ent)
                ta.Ta.AddNewlyCreatedDBObject(ent, True)
            Next
        End Using
        Me.CommitTransaction(ta)
        ' Runs after the commit, so ExtMin and ExtMax include the new entities.
        _database.UpdateExt(True)
    End Sub

    ''' <summary>
    ''' Vertices get zero bulge and zero widths. An empty point list gives a polyline with no
    ''' vertices, which AddShapes still appends.
    ''' </summary>
    Private Shared Function ToPolyline(points As SdoPointCollection, closed As Boolean) As Polyline
        Dim pl As New Polyline()
        For i As Integer = 0 To points.Count - 1
            pl.AddVertexAt(i, ToPoint2d(points.Item(i)), 0, 0, 0)
        Next
        pl.Closed = closed
        Return pl
    End Function

    ''' <summary>
    ''' The text is anchored at its lower-left corner, turned about the pin like the shape.
    ''' </summary>
    Private Function ToMText(shape As SdoTextShape, ta As CadPageTransaction) As MText
        ' The shape's lower-left corner is turned about Pin by the shape's angle. With the
        ' BottomLeft attachment, that turned point is where the text is anchored.
        Dim location As SdoPoint = SdoTools.GetRotationPoint(shape.GetLeftBottomPoint, shape.Pin, SdoMath.Radians(shape.Angle))
        Dim text As New MText()
        ' Only CRLF pairs become \P, MText's paragraph break. A lone LF or CR is left as it is.
        text.Contents = shape.Text.Replace(vbCrLf, "\P")
        text.Location = ToPoint3d(location)
        text.TextHeight = shape.TextFontHeight
        text.Attachment = AttachmentPoint.BottomLeft
        text.Rotation = SdoMath.Radians(shape.Angle)
        ' Direction is the unit vector (cos, sin, 0) of the same angle as Rotation.
        text.Direction = New Vector3d(Math.Cos(text.Rotation), Math.Sin(text.Rotation), 0)
        text.Color = Teigha.Colors.Color.FromColorIndex(Teigha.Colors.ColorMethod.ByAci, CShort(CadColor.GetNearColorIndex(shape.TextColor)))
        ' With no font name, the text keeps the database's default style. Otherwise a style is
        ' looked up by the font name and created once if missing. The Font exists only while
        ' CreateItem runs, and the new style goes into Items.
        If shape.TextFontName <> "" Then
            Dim style As CadPageTextStyle = _textStyleSelecter.NameOf(shape.TextFontName)
            If style Is Nothing Then
                Using font As New Font(shape.TextFontName, 10, shape.TextFontStyle)
                    style = _textStyleSelecter.CreateItem(ta, shape.TextFontName, font)
                End Using
                _textStyleSelecter.Items.Add(style)
            End If
            text.TextStyleId = style.ObjectId
        End If
        Return text
    End Function

    ''' <summary>
    ''' The image is written as "Image{n}.png" into the folder, which is created when missing.
    ''' </summary>
    Private Function ToRasterImage(shape As SdoImageShape, imagesFolderPath As String, number As Integer, ta As CadPageTransaction) As RasterImage
        If shape.Image Is Nothing Then Return Nothing
        ' CreateDirectory does nothing if the folder already exists.
        IO.Directory.CreateDirectory(imagesFolderPath)
        Dim filePath As String = IO.Path.Combine(imagesFolderPath, "Image" & number & ".png")
        shape.Image.Save(filePath, Imaging.ImageFormat.Png)

        Dim imageDef As New RasterImageDef()
        imageDef.SourceFileName = filePath
        ' The image dictionary is opened for write and the definition is stored under the file
        ' name without extension, such as "Image3". SetAt adds the definition to the database,
        ' which gives ImageDefId a valid ObjectId below.
        Using dic As DBDictionary = DirectCast(ta.Ta.GetObject(RasterImageDef.CreateImageDictionary(_database), OpenMode.ForWrite), DBDictionary)
            dic.SetAt(IO.Path.GetFileNameWithoutExtension(filePath), imageDef)
        End Using
        imageDef.Load()

        Dim angle As Double = SdoMath.Radians(shape.Angle)
        Dim origin As SdoPoint = SdoTools.GetRotationPoint(shape.GetLeftBottomPoint, shape.Pin, angle)
        Dim image As New RasterImage()
        image.ImageDefId = imageDef.ObjectId
        ' The U vector is Width along the angle and V is Height at a right angle to it, starting
        ' from the turned lower-left corner. At angle 0, U = (Width,0,0) and V = (0,Height,0).
        image.Orientation = New CoordinateSystem3d(ToPoint3d(origin),
                                                   New Vector3d(shape.Width * Math.Cos(angle), shape.Width * Math.Sin(angle), 0),
                                                   New Vector3d(-shape.Height * Math.Sin(angle), shape.Height * Math.Cos(angle), 0))
        Return image
    End Function

    ''' <summary>
    ''' An empty page layer name goes to layer "0". A new layer takes the page layer's colour.
    ''' </summary>
    Private Function GetLayerName(layer As SdoLayer, ta As CadPageTransaction) As String
        Dim name As String = layer.Text
        If String.IsNullOrEmpty(name) Then Return "0"
        ' A CAD layer that already has this name keeps its own colour, even if the page layer's
        ' DrawColor differs.
        If _layerSelecter.NameOf(name) Is Nothing Then
            Dim item As CadPageLayer = _layerSelecter.CreateItem(name, ta)
            item.Color = layer.DrawColor
            _layerSelecter.Items.Add(item)
        End If
        Return name
    End Function

    ''' <summary>
    ''' Line styles map to the linetype names the DXF export of the drawing engine uses; the
    ''' dash patterns are the ones CadPageConverter reads back as the same style.
    ''' </summary>
    Private Function GetLinetypeName(style As DashStyle, ta As CadPageTransaction) As String
        ' Solid, Custom and any other style fall through to CONTINUOUS with no dashes. In the
        ' patterns, negative lengths are gaps and 0 is a dot.
        Dim name As String = "CONTINUOUS"
        Dim dashes As Double() = {}
        Select Case style
            Case DashStyle.Dash
                name = "DASHED" : dashes = {5, -2.5}
            Case DashStyle.Dot
                name = "DOT" : dashes = {0, -2.5}
            Case DashStyle.DashDot
                name = "DASHDOT" : dashes = {5, -2.5, 0, -2.5}
            Case DashStyle.DashDotDot
                name = "DIVIDE" : dashes = {5, -2.5, 0, -2.5, 0, -2.5}
        End Select
        Using table As LinetypeTable = DirectCast(ta.Ta.GetObject(_database.LinetypeTableId, OpenMode.ForWrite), LinetypeTable)
            ' A record is added only when the name is missing, so an existing linetype with this
            ' name keeps its own pattern.
            If Not table.Has(name) Then
                Dim record As New LinetypeTableRecord()
                record.Name = name
                record.NumDashes = dashes.Length
                For i As Integer = 0 To dashes.Length - 1
                    record.SetDashLengthAt(i, dashes(i))
                Next
                table.Add(record)
            End If
        End Using
        Return name
    End Function
#End Region

End Class
