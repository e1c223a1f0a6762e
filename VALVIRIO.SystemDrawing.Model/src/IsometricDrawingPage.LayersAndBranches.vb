' Creates a drawing database's named layers or finds them again, and builds two solid markers
' inside a block table record: a triangular prism and a tee. AddLayer adds one layer per name
' field and stores each returned id in the matching id field. LoadLayer fills the same fields from
' an existing layer table by matching names, and InitializeLayer resets them all to the null id.
' These 22 id fields are the state the three layer methods share. AddTriangle and AddTeesBranch
' each take a block record id and a layer id, append their entities, assign the layer only after
' appending, and return an entity id.
Imports VALVIRIO.Common
Imports VALVIRIO.StringModule
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports Teigha.BoundaryRepresentation
Imports System.Math
Imports Teigha.Colors
Imports Teigha.GraphicsSystem
Imports VALVIRIO.Common.COMMON_CONST
Imports VALVIRIO.CommonModule
Imports VALVIRIO.StdFigure
Imports VALVIRIO.SystemDrawing.GlobalModule
Imports Belnedex.CadDrawing
Imports Belnedex.CadDrawing.CadObject
Imports Belnedex.DrawingObjects
Imports VALVIRIO.Common.Logger

Partial Public Class IsometricDrawingPage 
    Implements IDisposable

    'Layer

    Private Sub AddLayer(pDb As Database)
        ' The layer table is opened for write because a new record is added for every name field.
        ' The 22 records go in a fixed order, and each one's id lands in the field paired with its
        ' name field. Each record sits in its own Using block, so its wrapper is disposed once Add
        ' has returned the id the class keeps.
        Using lt As LayerTable = CType(pDb.LayerTableId.GetObject(OpenMode.ForWrite), LayerTable)
            'レイヤを作成する
            Using layerTblRec As New LayerTableRecord
                ' The name is set before Add so the record joins the table under that name.
                layerTblRec.Name = _ouLayerText
                _ouLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _iuLayerText
                _iuLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _pipeLayerText
                _pipeLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _verticalPipeLayerText
                _verticalPipeLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _branchLayerText
                _branchLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _headerLayerText
                _headerLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _sfsLayerText
                _sfsLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _mfsLayerText
                _mfsLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _ballValveLayerText
                _ballValveLayerId = lt.Add(layerTblRec)
            End Using

            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _riserLayerText
                _riserLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _pmvkitLayerText
                _pmvkitLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _endCapLayerText
                _endCapLayerId = lt.Add(layerTblRec)
            End Using

            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _pipeLengthTextLayerText
                _pipeLengthTextLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _ouIuModelTextLayerText
                _ouIuModelTextLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _textLineLayerText
                _textLineLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _legendLayerText
                _legendLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _systemDetailLayerText
                _systemDetailLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _legendMarkPipingDiameterLayerText
                _legendMarkPipingDiameterLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _legendMarkComponentModelLayerText
                _legendMarkComponentModelLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _backGroundTextLayerText
                _backGroundTextLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _frameLayerText
                _frameLayerId = lt.Add(layerTblRec)
            End Using
            Using layerTblRec As New LayerTableRecord
                layerTblRec.Name = _ouIuModelMarkLayerText
                _ouIuModelMarkLayerId = lt.Add(layerTblRec)
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Rebuilds the same 22 id fields from a database that already holds these layers, by walking
    ''' every record in the layer table and matching its name. A record whose name matches none of
    ''' the name fields is skipped. A field whose name is absent keeps whatever value it had, so it
    ''' is the null id only if InitializeLayer ran first.
    ''' </summary>
    Private Sub LoadLayer(pDb As Database)
        'レイヤを読み込む
        Dim layerTableId As ObjectId = pDb.LayerTableId
        ' Read access is enough because only names and ids are read; each record wrapper is
        ' disposed at the end of its iteration.
        Using lt As LayerTable = CType(layerTableId.GetObject(OpenMode.ForRead), LayerTable)
            For Each layerTblRecId As ObjectId In lt
                Using layerTblRec As LayerTableRecord = CType(layerTblRecId.GetObject(OpenMode.ForRead), LayerTableRecord)
                    Dim name = layerTblRec.Name
                    ' Select Case takes the first Case equal to the name, so if two name fields
                    ' held the same text, only the earlier field in this list would be set for
                    ' that record.
                    Select Case name
                        Case _ouLayerText
                            _ouLayerId = layerTblRec.Id
                        Case _iuLayerText
                            _iuLayerId = layerTblRec.Id
                        Case _pipeLayerText
                            _pipeLayerId = layerTblRec.Id
                        Case _verticalPipeLayerText
                            _verticalPipeLayerId = layerTblRec.Id
                        Case _branchLayerText
                            _branchLayerId = layerTblRec.Id
                        Case _headerLayerText
                            _headerLayerId = layerTblRec.Id
                        Case _sfsLayerText
                            _sfsLayerId = layerTblRec.Id
                        Case _mfsLayerText
                            _mfsLayerId = layerTblRec.Id
                        Case _ballValveLayerText
                            _ballValveLayerId = layerTblRec.Id
                        Case _riserLayerText
                            _riserLayerId = layerTblRec.Id
                        Case _pmvkitLayerText
                            _pmvkitLayerId = layerTblRec.Id
                        Case _endCapLayerText
                            _endCapLayerId = layerTblRec.Id
                        Case _pipeLengthTextLayerText
                            _pipeLengthTextLayerId = layerTblRec.Id
                        Case _ouIuModelTextLayerText
                            _ouIuModelTextLayerId = layerTblRec.Id
                        Case _textLineLayerText
                            _textLineLayerId = layerTblRec.Id
                        Case _legendLayerText
                            _legendLayerId = layerTblRec.Id
                        Case _systemDetailLayerText
                            _systemDetailLayerId = layerTblRec.Id
                        Case _legendMarkPipingDiameterLayerText
                            _legendMarkPipingDiameterLayerId = layerTblRec.Id
                        Case _legendMarkComponentModelLayerText
                            _legendMarkComponentModelLayerId = layerTblRec.Id
                        Case _backGroundTextLayerText
                            _backGroundTextLayerId = layerTblRec.Id
                        Case _frameLayerText
                            _frameLayerId = layerTblRec.Id
                        Case _ouIuModelMarkLayerText
                            _ouIuModelMarkLayerId = layerTblRec.Id
                    End Select
                End Using
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Clears all 22 layer id fields to the default ObjectId without touching any database; these
    ''' are the same fields AddLayer and LoadLayer set.
    ''' </summary>
    Private Sub InitializeLayer()
        _ouLayerId = Nothing
        _iuLayerId = Nothing
        _pipeLayerId = Nothing
        _verticalPipeLayerId = Nothing
        _branchLayerId = Nothing
        _headerLayerId = Nothing
        _sfsLayerId = Nothing
        _mfsLayerId = Nothing
        _ballValveLayerId = Nothing
        _riserLayerId = Nothing
        _pmvkitLayerId = Nothing
        _endCapLayerId = Nothing
        _pipeLengthTextLayerId = Nothing
        _ouIuModelTextLayerId = Nothing
        _textLineLayerId = Nothing
        _legendLayerId = Nothing
        _systemDetailLayerId = Nothing
        _legendMarkPipingDiameterLayerId = Nothing
        _legendMarkComponentModelLayerId = Nothing
        _backGroundTextLayerId = Nothing
        _frameLayerId = Nothing
        _ouIuModelMarkLayerId = Nothing
    End Sub
    ''' <summary>
    ''' Builds a closed triangular prism as one PolyFaceMesh: a triangle in the XY plane, extruded
    ''' by thickness along Z and centred on pt, with color passed for each face record. In all four
    ''' directions the prism fits a box that is width along X, height along Y and thickness along Z,
    ''' centred on pt; direction only decides where the apex sits. The base edge lies on the named
    ''' side and the apex on the opposite side. Returns the mesh id.
    ''' </summary>
    Private Function AddTriangle(btrId As ObjectId, pt As Point3d, width As Double, height As Double, direction As AutomaticBranchDirectionKeys, thickness As Decimal, color As System.Drawing.Color, layerId As ObjectId) As ObjectId
        Dim edgeId As New ObjectId
        ' The block record is opened for write because the mesh is appended to it, and the mesh
        ' takes its defaults from the database that owns that record.
        Using btr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using db As Database = btr.Database
                Using polyFaceMeshEnt As New PolyFaceMesh
                    polyFaceMeshEnt.SetDatabaseDefaults(db)
                    btr.AppendEntity(polyFaceMeshEnt)
                    'データベース登録後に設定する
                    polyFaceMeshEnt.LayerId = layerId
                    Dim _width = width
                    Dim _height = height
                    ' thickness arrives as Decimal and is converted once so the vertex arithmetic
                    ' stays in Double.
                    Dim _thickness = Convert.ToDouble(thickness)
                    Select Case direction
                        Case AutomaticBranchDirectionKeys.Left
                            ' The first three vertices form the face at Z + thickness/2 and the
                            ' next three repeat them at Z - thickness/2, so vertex n+3 lies under
                            ' vertex n. Example for Left with pt at the origin, width 10, height
                            ' 6, thickness 2: (5,0,1), (-5,3,1), (-5,-3,1), then the same points
                            ' at Z -1. The apex is therefore at X +5 and the base at X -5.
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y + _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y - _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y, pt.Z - _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y + _height / 2, pt.Z - _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y - _height / 2, pt.Z - _thickness / 2)
                        Case AutomaticBranchDirectionKeys.Right
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y + _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y - _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y, pt.Z - _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y + _height / 2, pt.Z - _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y - _height / 2, pt.Z - _thickness / 2)
                        Case AutomaticBranchDirectionKeys.Up
                            ' For Up the apex is at Y - height/2 and the base at Y + height/2;
                            ' Down mirrors this. Example with pt at the origin, width 10 and
                            ' height 6: apex (0,-3), base corners (-5,3) and (5,3).
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X, pt.Y - _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y + _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y + _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X, pt.Y - _height / 2, pt.Z - _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y + _height / 2, pt.Z - _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y + _height / 2, pt.Z - _thickness / 2)
                        Case AutomaticBranchDirectionKeys.Down
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X, pt.Y + _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y - _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y - _height / 2, pt.Z + _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X, pt.Y + _height / 2, pt.Z - _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X - _width / 2, pt.Y - _height / 2, pt.Z - _thickness / 2)
                            AppendPfMeshVertex(polyFaceMeshEnt, pt.X + _width / 2, pt.Y - _height / 2, pt.Z - _thickness / 2)
                    End Select

                    ' Face records list 1-based vertex positions in the order appended above.
                    ' 1-2-3 and 4-5-6 are the two triangular caps, and the quads 1-2-5-4, 1-3-6-4
                    ' and 2-3-6-5 join each triangle edge to its copy on the other cap, closing
                    ' the prism.
                    Dim mshRecUp As New List(Of Int16)(New Int16() {1, 2, 3})
                    AppendFaceRecord(polyFaceMeshEnt, mshRecUp, color)
                    Dim mshRecDw As New List(Of Int16)(New Int16() {4, 5, 6})
                    AppendFaceRecord(polyFaceMeshEnt, mshRecDw, color)
                    Dim mshRecLh As New List(Of Int16)(New Int16() {1, 2, 5, 4})
                    AppendFaceRecord(polyFaceMeshEnt, mshRecLh, color)
                    Dim mshRecRh As New List(Of Int16)(New Int16() {1, 3, 6, 4})
                    AppendFaceRecord(polyFaceMeshEnt, mshRecRh, color)
                    Dim mshRecUk As New List(Of Int16)(New Int16() {2, 3, 6, 5})
                    AppendFaceRecord(polyFaceMeshEnt, mshRecUk, color)
                    ' The id is read inside the Using block, while the mesh wrapper is still open.
                    edgeId = polyFaceMeshEnt.Id
                End Using
            End Using
        End Using
        Return edgeId
    End Function

    ''' <summary>
    ''' Builds a tee from two cylinders with the same radius, width/6, on layerId in btrId. The
    ''' first is a run of length width along X centred on pt; the second is a stub of length width/2
    ''' running along +Y from pt. CreateFrustum with equal base and top radii gives a straight
    ''' cylinder, and both solids get the same transparency and color.
    ''' </summary>
    Private Function AddTeesBranch(btrId As ObjectId, pt As Point3d, width As Double, height As Double, color As System.Drawing.Color, layerId As ObjectId) As ObjectId
        Dim edgeId As New ObjectId

        Using btr As BlockTableRecord = CType(btrId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            Using db As Database = btr.Database
                'Solid3d*2の作成
                Using solidEnt As New Solid3d
                    solidEnt.SetDatabaseDefaults(db)
                    btr.AppendEntity(solidEnt)
                    'データベース登録後に設定する
                    solidEnt.LayerId = layerId
                    ' The radius is a sixth of width, so the pipe diameter is a third of it. With
                    ' width 12, r is 2, giving a pipe 4 across that is 12 long.
                    Dim r As Double = width / 3 / 2
                    Dim h As Double = width
                    solidEnt.CreateFrustum(h, r, r, r)

                    solidEnt.Transparency = New Transparency(CByte(255))

                    solidEnt.Color = Teigha.Colors.Color.FromColor(color)

                    Dim Vx As Vector3d = Vector3d.ZAxis
                    Dim Vd As Vector3d = Vector3d.XAxis
                    Dim rad As Double = Vx.GetAngleTo(Vd)
                    ' GetAngleTo gives π/2 between Z and X. Turning by -π/2 about Y lays the
                    ' frustum's Z axis along X. The body is then moved from the origin to pt, so
                    ' with pt at the origin and width 12 the run spans X -6 to 6.
                    solidEnt.TransformBy(Matrix3d.Rotation(-rad, Vector3d.YAxis, New Point3d(0, 0, 0)))
                    solidEnt.TransformBy(Matrix3d.Displacement(pt.GetAsVector()))

                    edgeId = solidEnt.Id
                End Using
                ' The stub reuses the run's radius at half the length, so with width 12 it is 6
                ' long and 4 across.
                Using solidEnt As New Solid3d
                    solidEnt.SetDatabaseDefaults(db)
                    btr.AppendEntity(solidEnt)
                    'データベース登録後に設定する
                    solidEnt.LayerId = layerId
                    Dim r As Double = width / 3 / 2
                    Dim hR As Double = width / 2 
                    solidEnt.CreateFrustum(hR, r, r, r)
                    solidEnt.Transparency = New Transparency(CByte(255))

                    solidEnt.Color = Teigha.Colors.Color.FromColor(color)

                    Dim Vx As Vector3d = Vector3d.ZAxis
                    Dim Vd As Vector3d = Vector3d.YAxis
                    Dim rad As Double = Vx.GetAngleTo(Vd)
                    ' GetAngleTo again gives π/2, and turning by -π/2 about X sends the frustum's
                    ' Z axis to +Y.
                    solidEnt.TransformBy(Matrix3d.Rotation(-rad, Vector3d.XAxis, New Point3d(0, 0, 0)))
                    ' After the rotation the stub spans Y from -width/4 to +width/4. Shifting it
                    ' by width/4 makes it start on the run's axis and end at +width/2, so it
                    ' sticks out on one side only. With pt at the origin and width 12 the stub
                    ' spans Y 0 to 6.
                    solidEnt.TransformBy(Matrix3d.Displacement(Vector3d.YAxis * width / 4))
                    solidEnt.TransformBy(Matrix3d.Displacement(pt.GetAsVector()))

                    ' This overwrites the run's id, so callers receive only the stub's id; the run
                    ' stays in the block record without its id being returned.
                    edgeId = solidEnt.Id
                End Using
            End Using
        End Using
        Return edgeId
    End Function

End Class
