' Creates the 3D entities an isometric drawing page is built from: riser prisms, end caps, ball
' valves, spheres, slabs, polylines, arcs and axis guide lines. Each method opens the target block
' table record for write, creates an entity, applies database defaults, appends it, sets its layer
' and colour, and returns the new ObjectId (a list of them for guide lines). AddBox builds on
' AddBlock and AddLine builds on Add3dPolyline. The mesh builders add vertices first and then
' faces through AppendPfMeshVertex and AppendFaceRecord, with face indices that count the added
' vertices from 1. Colours come from class fields such as _branchColor, _endCapColor,
' _ballBalveColor, _pmvKitColor and _pipeLineColor unless a colour is passed in.
Imports System.Linq
Imports System
Imports Belnedex.Com.Comconst
Imports Belnedex.CadDrawing
Imports System.Math
Imports Belnedex.DrawingObjects
Imports System.Collections.Generic
Imports Teigha.Colors
Imports Teigha.Geometry
Imports Teigha.DatabaseServices
Imports Teigha.Runtime
Imports Teigha.GraphicsInterface
Imports LsDev.SimpleMath

'データ処理メソッド集
Partial Public Class IsometricDrawingPage
    Implements IDisposable

    ''' <summary>
    ''' Builds a triangular prism as a poly-face mesh: one triangle at Y + depth/2 (vertices 1–3),
    ''' the same triangle at Y − depth/2 (vertices 4–6), and five faces joining them. For example,
    ''' at the origin with width 10, height 8 and isUpper true, the front vertices are (0, 2.5, −4),
    ''' (−5, 2.5, 4) and (5, 2.5, 4), so the triangle points downward.
    ''' </summary>
    Private Function AddRiser(ByVal btrId As ObjectId, ByVal pt As Point3d, ByVal width As Double,
                              ByVal height As Double, ByVal isUpper As Boolean, ByVal layerId As ObjectId) As ObjectId
        Dim objId As New ObjectId
        Using btr As BlockTableRecord = DirectCast(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using db As Database = btr.Database
                Using polyFace As New PolyFaceMesh
                    polyFace.SetDatabaseDefaults(db)
                    btr.AppendEntity(polyFace)
                    polyFace.LayerId = layerId

                    Dim width2 As Double = width
                    ' The prism thickness along Y is fixed at 5 whatever width and height are
                    ' passed.
                    Dim depth As Double = 5
                    Dim height2 As Double = height

                    ' With isUpper the apex sits at Z − height/2 and the base edge at Z +
                    ' height/2, so the triangle points down; otherwise the apex is at the top and
                    ' it points up.
                    If (isUpper) Then
                        AppendPfMeshVertex(polyFace, pt.X, pt.Y + depth / 2, pt.Z - height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X - width2 / 2, pt.Y + depth / 2, pt.Z + height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X + width2 / 2, pt.Y + depth / 2, pt.Z + height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X, pt.Y - depth / 2, pt.Z - height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X - width2 / 2, pt.Y - depth / 2, pt.Z + height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X + width2 / 2, pt.Y - depth / 2, pt.Z + height2 / 2)
                    Else
                        AppendPfMeshVertex(polyFace, pt.X, pt.Y + depth / 2, pt.Z + height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X - width2 / 2, pt.Y + depth / 2, pt.Z - height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X + width2 / 2, pt.Y + depth / 2, pt.Z - height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X, pt.Y - depth / 2, pt.Z + height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X - width2 / 2, pt.Y - depth / 2, pt.Z - height2 / 2)
                        AppendPfMeshVertex(polyFace, pt.X + width2 / 2, pt.Y - depth / 2, pt.Z - height2 / 2)
                    End If

                    ' Indices count from 1 in the order the six vertices were added, so these
                    ' first two faces are the front and back triangles.
                    Dim face As New List(Of Short)()
                    face.Add(1)
                    face.Add(2)
                    face.Add(3)
                    AppendFaceRecord(polyFace, face, _branchColor)

                    face = New List(Of Short)()
                    face.Add(4)
                    face.Add(5)
                    face.Add(6)
                    AppendFaceRecord(polyFace, face, _branchColor)

                    ' Each side quad pairs a front edge with the matching back edge, walked around
                    ' the perimeter (1-2-5-4, not 1-2-4-5) so the quad does not cross itself.
                    face = New List(Of Short)()
                    face.Add(1)
                    face.Add(2)
                    face.Add(5)
                    face.Add(4)
                    AppendFaceRecord(polyFace, face, _branchColor)

                    face = New List(Of Short)()
                    face.Add(1)
                    face.Add(3)
                    face.Add(6)
                    face.Add(4)
                    AppendFaceRecord(polyFace, face, _branchColor)

                    face = New List(Of Short)()
                    face.Add(2)
                    face.Add(3)
                    face.Add(6)
                    face.Add(5)
                    AppendFaceRecord(polyFace, face, _branchColor)

                    objId = polyFace.Id
                End Using
            End Using
        End Using
        Return objId
    End Function

    ''' <summary>
    ''' Builds a closed cylinder as a surface of revolution: a four-point profile is swept in 16
    ''' steps of 360/16 = 22.5° around the Y axis (up/down) or the X axis (other directions).
    ''' Profile points that lie on the rotation axis stay fixed and form the flat ends.
    ''' </summary>
    Private Function AddEndCap(ByVal btrId As ObjectId, ByVal pt As Point3d, ByVal width As Double,
                               ByVal height As Double, ByVal direction As EndCapDirectionKeys, ByVal layerId As ObjectId) As ObjectId
        Dim objId As New ObjectId
        Using btr As BlockTableRecord = DirectCast(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using polyMesh As New PolygonMesh
                Using db As Database = btr.Database
                    polyMesh.SetDatabaseDefaults(db)
                End Using
                btr.AppendEntity(polyMesh)
                polyMesh.LayerId = layerId

                ' M is the number of rotation steps (rows) and N the number of profile points
                ' (columns); the loops below must add exactly M × N vertices in row order.
                Dim mSize As Short = 16
                Dim nSize As Short = 4
                polyMesh.MSize = mSize
                polyMesh.NSize = nSize

                Dim mainRadius As Double = 0
                Dim subRadius As Double = 0
                Dim vertexes() As Vector3d
                ' Up/down: the profile spans X = 0..mainRadius at Y = ±subRadius, so rotating
                ' about Y gives radius 3/8 of width and length 3/4 of height along Y. With width
                ' 16 and height 8 that is radius 6 from Y −3 to Y 3.
                If ((direction = EndCapDirectionKeys.down) OrElse (direction = EndCapDirectionKeys.up)) Then
                    mainRadius = width * 3 / 8
                    subRadius = height * 3 / 8
                    vertexes = New Vector3d() {New Vector3d(0, -subRadius, 0), New Vector3d(mainRadius, -subRadius, 0), New Vector3d(mainRadius, subRadius, 0), New Vector3d(0, subRadius, 0)}
                Else
                    ' Other directions: the profile spans X = ±mainRadius at Y = 0..subRadius, so
                    ' rotating about X gives a cylinder along X with length 3/4 of height and
                    ' radius 3/8 of width.
                    mainRadius = height * 3 / 8
                    subRadius = width * 3 / 8
                    vertexes = New Vector3d() {New Vector3d(mainRadius, 0, 0), New Vector3d(mainRadius, subRadius, 0), New Vector3d(-mainRadius, subRadius, 0), New Vector3d(-mainRadius, 0, 0)}
                End If

                ' Each profile point is added before it is rotated, so the first row is the
                ' unrotated profile and the sixteenth sits at 337.5°. MakeMClosed then joins the
                ' last row back to the first instead of repeating the 360° row.
                For i As Integer = 0 To mSize - 1
                    For j As Integer = 0 To nSize - 1
                        AppendPgMeshVertex(polyMesh, pt + vertexes(j))
                        If ((direction = EndCapDirectionKeys.down) OrElse (direction = EndCapDirectionKeys.up)) Then
                            vertexes(j) = vertexes(j).RotateBy(OdaToRadian(360 / mSize), Vector3d.YAxis)
                        Else
                            vertexes(j) = vertexes(j).RotateBy(OdaToRadian(360 / mSize), Vector3d.XAxis)
                        End If

                    Next
                Next

                polyMesh.Color = Teigha.Colors.Color.FromColor(_endCapColor)
                polyMesh.MakeMClosed()
                objId = polyMesh.Id
            End Using
        End Using
        Return objId
    End Function

    ''' <summary>
    ''' Adds one vertex to a polygon mesh, appending it first and then setting its position.
    ''' </summary>
    Private Sub AppendPgMeshVertex(ByVal pPgMesh As PolygonMesh, ByVal pos As Point3d)
        Using pgMeshVert As New PolygonMeshVertex
            pPgMesh.AppendVertex(pgMeshVert)
            pgMeshVert.Position = pos
        End Using
    End Sub

    ''' <summary>
    ''' Draws a ball valve symbol: a new block definition named "BallBalveTri" holding one triangle,
    ''' two references to it facing opposite ways, and a sphere of radius width/4. Only the sphere's
    ''' id is returned.
    ''' </summary>
    Private Function AddBallValve(ByVal pBlocks As BlockTable, ByVal btrId As ObjectId, ByVal pt As Point3d,
           ByVal width As Double, ByVal height As Double, ByVal layerId As ObjectId) As ObjectId
        Dim objId As New ObjectId
        Using btr As BlockTableRecord = DirectCast(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using db As Database = btr.Database
                Using btrBallBalve As New BlockTableRecord
                    btrBallBalve.Name = "BallBalveTri"
                    Dim btrBallBalveID As ObjectId = pBlocks.Add(btrBallBalve)

                    ' The triangle is drawn at half the valve width and height in the new
                    ' definition, around the origin.
                    AddTriangle(btrBallBalveID, Point3d.Origin, width / 2, height / 2, AutomaticBranchDirectionKeys.Left, 2, _ballBalveColor, layerId)

                    ' The two references are placed at X = ∓width/4 with Y and Z of zero, while
                    ' the sphere below is moved to pt.
                    Dim bPos As New Point3d(-width / 4, 0, 0)
                    Using brLeft As New BlockReference(bPos, btrId)
                        brLeft.SetDatabaseDefaults(db)
                        btr.AppendEntity(brLeft)
                        ' The reference is constructed with btrId but then pointed at the triangle
                        ' definition, so it shows the triangle.
                        brLeft.BlockTableRecord = btrBallBalveID
                        brLeft.SetLayerId(layerId, True)
                    End Using

                    bPos = New Point3d(width / 4, 0, 0)
                    Using brRight As New BlockReference(bPos, btrId)
                        brRight.SetDatabaseDefaults(db)
                        btr.AppendEntity(brRight)
                        brRight.BlockTableRecord = btrBallBalveID
                        ' Turning the right-hand copy by 180° mirrors the triangle so the two
                        ' copies face each other.
                        brRight.Rotation = SdoMath.Radians(180)
                        brRight.SetLayerId(layerId, True)
                    End Using
                End Using

                ' CreateSphere builds the solid centred on the origin, so the displacement by pt's
                ' vector is what places it.
                Using spherBallBalve As New Solid3d()
                    spherBallBalve.SetDatabaseDefaults(db)
                    btr.AppendEntity(spherBallBalve)
                    Dim unionMove As Matrix3d = Matrix3d.Displacement(pt.GetAsVector())
                    spherBallBalve.CreateSphere(width / 4)
                    spherBallBalve.TransformBy(unionMove)
                    spherBallBalve.Color = Teigha.Colors.Color.FromColor(_ballBalveColor)
                    spherBallBalve.LayerId = layerId
                    objId = spherBallBalve.Id
                End Using
            End Using
        End Using
        Return objId
    End Function

    ''' <summary>
    ''' Adds a sphere of the given radius centred at pt in _pmvKitColor, built the same way as the
    ''' ball valve sphere.
    ''' </summary>
    Private Function AddPmvKit(ByVal btrId As ObjectId, ByVal pt As Point3d,
                               ByVal radius As Double, ByVal layerId As ObjectId) As ObjectId
        Dim objId As New ObjectId
        Using btr As BlockTableRecord = DirectCast(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using db As Database = btr.Database

                Using solid3d As New Solid3d()
                    solid3d.SetDatabaseDefaults(db)
                    btr.AppendEntity(solid3d)
                    Dim unionMove As Matrix3d = Matrix3d.Displacement(pt.GetAsVector())
                    solid3d.CreateSphere(radius)
                    solid3d.TransformBy(unionMove)
                    solid3d.Color = Teigha.Colors.Color.FromColor(_pmvKitColor)
                    solid3d.LayerId = layerId
                    objId = solid3d.Id
                End Using
            End Using
        End Using
        Return objId
    End Function

    ''' <summary>
    ''' Turns a four-point outline into a slab of the given thickness centred on each point's Z.
    ''' Point k gives vertex 2k+1 at Z + t/2 and vertex 2k+2 at Z − t/2, so vertices 1–8 are p0
    ''' top/bottom, p1, p2, p3. The fixed face lists need exactly four points in perimeter order.
    ''' </summary>
    Private Function AddBlock(ByVal btrId As ObjectId, ByVal points As List(Of Point3d),
                ByVal color As System.Drawing.Color, ByVal thickness As Decimal, ByVal layerId As ObjectId) As ObjectId
        Dim objId As New ObjectId
        Using btr As BlockTableRecord = DirectCast(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using db As Database = btr.Database
                Using polyFace As New PolyFaceMesh
                    polyFace.SetDatabaseDefaults(db)
                    btr.AppendEntity(polyFace)
                    polyFace.LayerId = layerId
                    For i As Integer = 0 To points.Count - 1
                        Dim pt As Point3d = points(i)
                        AppendPfMeshVertex(polyFace, pt.X, pt.Y, pt.Z + Decimal.Divide(thickness, 2))
                        AppendPfMeshVertex(polyFace, pt.X, pt.Y, pt.Z - Decimal.Divide(thickness, 2))
                    Next

                    ' Side between p0 and p1 (top 1, 3; bottom 4, 2).
                    Dim face As New List(Of Short)()
                    face.Add(1)
                    face.Add(3)
                    face.Add(4)
                    face.Add(2)
                    AppendFaceRecord(polyFace, face, color)

                    ' Top face from the four odd (upper) vertices, followed by the bottom face
                    ' from the four even ones.
                    face = New List(Of Short)()
                    face.Add(1)
                    face.Add(3)
                    face.Add(5)
                    face.Add(7)
                    AppendFaceRecord(polyFace, face, color)

                    face = New List(Of Short)()
                    face.Add(2)
                    face.Add(4)
                    face.Add(6)
                    face.Add(8)
                    AppendFaceRecord(polyFace, face, color)

                    ' Remaining sides: p1–p2, p2–p3, and p3 back to p0.
                    face = New List(Of Short)()
                    face.Add(3)
                    face.Add(4)
                    face.Add(6)
                    face.Add(5)
                    AppendFaceRecord(polyFace, face, color)

                    face = New List(Of Short)()
                    face.Add(5)
                    face.Add(6)
                    face.Add(8)
                    face.Add(7)
                    AppendFaceRecord(polyFace, face, color)

                    face = New List(Of Short)()
                    face.Add(1)
                    face.Add(2)
                    face.Add(8)
                    face.Add(7)
                    AppendFaceRecord(polyFace, face, color)

                    objId = polyFace.Id
                End Using
            End Using

        End Using
        Return objId
    End Function

    ''' <summary>
    ''' Sets the four corners of a width × height rectangle in the XY plane at location.Z, going
    ''' clockwise from top-left, and lets AddBlock extrude them by depth along Z. For width 10,
    ''' height 4 and depth 2 at the origin this gives corners (±5, ±2, 0) and a slab from Z −1 to Z
    ''' 1.
    ''' </summary>
    Private Function AddBox(ByVal btrId As ObjectId, ByVal location As Point3d, ByVal width As Double,
                        ByVal height As Double, ByVal depth As Double, ByVal layerId As ObjectId,
                        ByVal color As System.Drawing.Color) As ObjectId
        Dim points As New List(Of Point3d)
        points.Add(New Point3d(location.X - width / 2, location.Y + height / 2, location.Z))
        points.Add(New Point3d(location.X + width / 2, location.Y + height / 2, location.Z))

        points.Add(New Point3d(location.X + width / 2, location.Y - height / 2, location.Z))
        points.Add(New Point3d(location.X - width / 2, location.Y - height / 2, location.Z))
        Return AddBlock(btrId, points, color, CType(depth, Decimal), layerId)
    End Function

    ''' <summary>
    ''' Draws a straight segment as a two-vertex 3D polyline, so it has the same colour and layer
    ''' handling as longer polylines.
    ''' </summary>
    Private Function AddLine(ByVal btrId As ObjectId, ByVal startPt As Point3d,
                             ByVal endPt As Point3d, ByVal layerId As ObjectId, ByVal color As System.Drawing.Color) As ObjectId
        Dim points As New List(Of Point3d)
        points.Add(startPt)
        points.Add(endPt)
        Return Add3dPolyline(btrId, points, layerId, color)
    End Function

    ''' <summary>
    ''' Builds a 3D polyline through the points in list order. The polyline is appended to the
    ''' record before any vertex is added, and each vertex's position is set after AppendVertex.
    ''' </summary>
    Private Function Add3dPolyline(ByVal btrId As ObjectId, ByVal points As List(Of Point3d), ByVal layerId As ObjectId, ByVal color As System.Drawing.Color) As ObjectId
        Dim objId As New ObjectId
        Using btr As BlockTableRecord = DirectCast(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using db As Database = btr.Database
                Dim poly As New Polyline3d
                poly.SetDatabaseDefaults(db)
                btr.AppendEntity(poly)
                poly.Color = Teigha.Colors.Color.FromColor(color)
                poly.SetLayerId(layerId, True)
                For j As Integer = 0 To points.Count - 1
                    Dim pt As Point3d = points(j)
                    Using vert As New PolylineVertex3d
                        vert.SetDatabaseDefaults(db)
                        poly.AppendVertex(vert)
                        vert.Position = pt
                    End Using
                Next
                ' The id is read before the wrapper is disposed; the returned ObjectId still
                ' refers to the entity, as with the Using blocks elsewhere.
                objId = poly.Id
                poly.Dispose()
            End Using
        End Using
        Return objId
    End Function

    ''' <summary>
    ''' Draws a half circle whose diameter runs from startPt to endPt: radius is half the distance,
    ''' centre is the midpoint, and the 0°–180° span with normal Y makes it bulge along Z.
    ''' </summary>
    Private Function AddArc(ByVal btrId As ObjectId, ByVal startPt As Point3d,
                            ByVal endPt As Point3d, ByVal layerId As ObjectId) As ObjectId
        Dim objId As ObjectId
        Using btr As BlockTableRecord = DirectCast(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using db As Database = btr.Database
                Using downsteamRoundedCornerArc As New Arc()
                    downsteamRoundedCornerArc.SetDatabaseDefaults(db)
                    btr.AppendEntity(downsteamRoundedCornerArc)
                    Dim rad As Double = GetPointDistance(startPt, endPt) / 2
                    downsteamRoundedCornerArc.Radius = rad
                    Dim centerPt As Point3d = GetMiddlePoint(startPt, endPt)
                    downsteamRoundedCornerArc.Center = centerPt
                    downsteamRoundedCornerArc.StartAngle = OdaToRadian(0)
                    downsteamRoundedCornerArc.EndAngle = OdaToRadian(180)
                    downsteamRoundedCornerArc.Normal = Vector3d.YAxis
                    Dim vector As Vector3d = startPt.GetVectorTo(endPt)
                    ' GetAngleTo gives an unsigned angle, so the sign is chosen from the Y
                    ' direction. Start (0, 10, 0) and end (10, 0, 0) give 45°; Y falls, so the arc
                    ' turns −45° about Z through the centre to lie along the chord.
                    Dim angle As Double = vector.GetAngleTo(Vector3d.XAxis)
                    If (startPt.Y >= endPt.Y) Then
                        downsteamRoundedCornerArc.TransformBy(Matrix3d.Rotation(-angle, Vector3d.ZAxis, centerPt))
                    Else
                        downsteamRoundedCornerArc.TransformBy(Matrix3d.Rotation(angle, Vector3d.ZAxis, centerPt))
                    End If

                    downsteamRoundedCornerArc.Color = Teigha.Colors.Color.FromColor(_pipeLineColor)
                    downsteamRoundedCornerArc.LayerId = layerId

                    objId = downsteamRoundedCornerArc.Id
                End Using
            End Using
        End Using
        Return objId
    End Function

    ''' <summary>
    ''' Adds three 200-unit lines from pt along X (red), Y (blue) and Z (green), returning their ids
    ''' in that order.
    ''' </summary>
    Private Function AddGuideLine(ByVal btrId As ObjectId, ByVal pt As Point3d) As List(Of ObjectId)
        Dim objIds As New List(Of ObjectId)
        Using btr As BlockTableRecord = DirectCast(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using db As Database = btr.Database
                ' One variable is reused for all three lines, each disposed once its id is stored.
                Dim myLine As Line = New Line()
                myLine.SetDatabaseDefaults(db)
                btr.AppendEntity(myLine)
                myLine.Color = Teigha.Colors.Color.FromColor(System.Drawing.Color.Red)
                myLine.StartPoint = pt
                myLine.EndPoint = pt + (Vector3d.XAxis * 200)
                objIds.Add(myLine.Id)
                myLine.Dispose()

                myLine = New Line()
                myLine.SetDatabaseDefaults(db)
                btr.AppendEntity(myLine)
                myLine.Color = Teigha.Colors.Color.FromColor(System.Drawing.Color.Blue)
                myLine.StartPoint = pt
                myLine.EndPoint = pt + (Vector3d.YAxis * 200)
                objIds.Add(myLine.Id)
                myLine.Dispose()

                myLine = New Line()
                myLine.SetDatabaseDefaults(db)
                btr.AppendEntity(myLine)
                myLine.Color = Teigha.Colors.Color.FromColor(System.Drawing.Color.Green)
                myLine.StartPoint = pt
                myLine.EndPoint = pt + (Vector3d.ZAxis * 200)
                objIds.Add(myLine.Id)
                myLine.Dispose()
            End Using
        End Using
        Return objIds
    End Function

End Class
