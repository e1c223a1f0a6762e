' Holds the isometric drawing page's nested helper types and option enums, together with its
' scaling and geometry helpers. Legend and system-detail blocks are built differently depending on
' whether the page is in output mode. SetFloorSpacingCalc sets the shared _floorSpacingCalc
' factor, and it must run before InstallationHeightFromLowestFloor, which multiplies elevations by
' that factor. The text-location helpers open a pipe entity read-only and return either its chord
' midpoint or a rate-weighted point between its ends. PipeLineVertexCollection measures a path by
' summing planar distances and height changes.
Imports System.ComponentModel
Imports Belnedex.DrawingObjects
Imports MELRERO.Common
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class IsometricDrawingPage
    Implements IDisposable

    ''' <summary>
    ''' Pairs a vertex list with a length. LengthText appends "m" to Length's default string form,
    ''' so 12.5 gives "12.5m".
    ''' </summary>
    Private Class PipeSectionVertex
        Private _vertexes As New PipeLineVertexCollection()
        Public Length As Decimal
        Public IsIntersectionPoint As Boolean
        Public ReadOnly Property Vertexes() As PipeLineVertexCollection
            Get
                Return _vertexes
            End Get
        End Property

        Public Sub New()
        End Sub

        Public ReadOnly Property LengthText As String
            Get
                Return Length.ToString() & "m"
            End Get
        End Property
    End Class

    Private Structure LegendItem
        Public Mark As String
        Public ModelName As String
        Public Count As Integer
    End Structure

    Public Enum LegendOptionKeys
        LegendTable
        FullModelNumbers
    End Enum

    Public Enum PaperOrientationKeys
        Portrait
        LandScape
    End Enum

    Public Enum PositionKeys
        TopLeft
        BottomLeft
        TopRight
        BottomRight
    End Enum

    Public Enum RenderMode
        ''' <summary>
        ''' The values are set explicitly, so reordering the members does not change the numbers
        ''' stored or passed.
        ''' </summary>
        BoundingBox = -1
        Optimized2D = 0
        Wireframe = 1
        HiddenLine = 2
        FlatShaded = 3
        GouraudShaded = 4
        FlatShadedWithWireframe = 5
        GouraudShadedWithWireframe = 6
        None = 7
    End Enum

    Public Enum TextSizeKeys
        Normal
        Small
        VerySmall
    End Enum

    Public Enum TextOrientationOptionKeys
        LabelsFaceCamera
        LabelsOnFloorPlane
    End Enum

    ''' <summary>
    ''' Each branch adds two named block records to the table, the legend first and then the system
    ''' detail. It passes each new id to a filler: the output mode uses the drawing fillers, the
    ''' other mode the image fillers. Using disposes each record after its filler returns.
    ''' </summary>
    Private Sub CreateSystemDetailAndLegends(pBlocks As BlockTable)
        If _isOutput Then
            Using pLegends = New BlockTableRecord()
                pLegends.Name = LegendName
                Dim idLegend As ObjectId = pBlocks.Add(pLegends)
                AddLegend(idLegend)
            End Using

            Using pDetail = New BlockTableRecord()
                pDetail.Name = SystemDetailName
                Dim idDetail As ObjectId = pBlocks.Add(pDetail)
                AddSystemDetail(idDetail)
            End Using
        Else
            Using pLegends = New BlockTableRecord()
                pLegends.Name = LegendName
                Dim idLegend As ObjectId = pBlocks.Add(pLegends)
                AddLegendImage(idLegend)
            End Using

            Using pDetail = New BlockTableRecord()
                pDetail.Name = SystemDetailName
                Dim idDetail As ObjectId = pBlocks.Add(pDetail)
                AddSystemDetailImage(idDetail)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Rescales to a base of 50 when _baseValue is positive, so 200 with a base of 100 gives 100. A
    ''' zero or negative base returns the value unchanged.
    ''' </summary>
    Private Function GetDecimal(value As Decimal) As Decimal
        If _baseValue > 0 Then
            'Scale=50, Base value=50
            'Scale=100, Base value=100
            value = value / _baseValue * 50
        End If
        Return value
    End Function

    ''' <summary>
    ''' Returns the floor's elevation, or 0 when no floor is given.
    ''' </summary>
    Private Function GetHeightFromLowestFloor(floorSelecter As Floors, floor As Floor) As Decimal
        Dim floorHeight As Decimal = 0

        If Not floor Is Nothing Then
            floorHeight = floor.Elevation
        End If

        Return floorHeight
    End Function

    Private Const _baseValueScale As Decimal = 50
    ''' <summary>
    ''' Starting factor: with _baseValue 100, 50/(100/1000) gives 500. If _MaxElevation is 3, then
    ''' 3*500 exceeds 1000, so the factor is capped at 1000/3 so the top elevation maps to 1000.
    ''' When _MaxElevation is 0, the factor is simply FloorSpancing.
    ''' </summary>
    Private Sub SetFloorSpacingCalc()
        If _MaxElevation <> 0 Then
            _floorSpacingCalc = _baseValueScale / (_baseValue / 1000)

            If (_MaxElevation * _floorSpacingCalc) > 1000 Then
                _floorSpacingCalc = 1000 / _MaxElevation
            End If

            Dim calc_floorSpancing As Integer = 0

            If ActiveItem.FloorSpancing > 100 Then
                ' Spacing above 100 grows four times as fast, so 120 becomes 180.
                calc_floorSpancing = ((ActiveItem.FloorSpancing - 100) * 4) + 100
            Else
                calc_floorSpancing = ActiveItem.FloorSpancing
            End If


            ' The percentage scales the factor, so a spacing of 180 multiplies it by 1.8 and a
            ' spacing of 50 halves it.
            _floorSpacingCalc *= calc_floorSpancing / 100.0

        Else
            _floorSpacingCalc = ActiveItem.FloorSpancing
        End If
    End Sub

    Public Function InstallationHeightFromLowestFloor(ts As TubingSystem, floorItem As Floor, elevation As Decimal) As Decimal
        Dim deviceInstallationHeight As Decimal

        ' If the elevation is 0 or equals the floor's own elevation, the floor's elevation is used
        ' (0 without a floor). Otherwise the given elevation is used. Both results are multiplied
        ' by _floorSpacingCalc.
        If (Not floorItem Is Nothing AndAlso elevation = floorItem.Elevation) OrElse elevation = 0 Then 'set Z compareing basis floor level on stage 1 and 2
            deviceInstallationHeight = GetHeightFromLowestFloor(ts.Floors, floorItem) * _floorSpacingCalc
        Else
            deviceInstallationHeight = elevation * _floorSpacingCalc
        End If
        Return deviceInstallationHeight
    End Function

    ''' <summary>
    ''' Only Polyline3d and Arc are handled, and any other entity yields the origin. The result is
    ''' the midpoint of the chord between the start and end points, so it is not on an arc's curve
    ''' and it ignores a polyline's inner vertices.
    ''' </summary>
    Public Shared Function GetLineTypeTextLocationOfAlongLine(pipeId As ObjectId, lineToSpace As Double, textSize As SdoSize, offsetX As Double,
                                     ByRef textAngel As Double) As Point3d
        Dim sdoPoint = New Point3d()
        Using ent As DBObject = pipeId.GetObject(OpenMode.ForRead)
            If TypeOf ent Is Polyline3d Then
                Using pl As Polyline3d = CType(pipeId.GetObject(OpenMode.ForRead), Polyline3d)
                    sdoPoint = GetMiddlePoint(pl.StartPoint, pl.EndPoint)
                End Using
            ElseIf TypeOf ent Is Arc Then
                Using pl As Arc = CType(pipeId.GetObject(OpenMode.ForRead), Arc)
                    sdoPoint = GetMiddlePoint(pl.StartPoint, pl.EndPoint)
                End Using
            End If
        End Using
        Return sdoPoint
    End Function

    Private Shared Function GetMiddlePoint(p1 As Point3d, p2 As Point3d) As Point3d
        Dim x3 As Double = (p1.X + p2.X) / 2
        Dim y3 As Double = (p1.Y + p2.Y) / 2
        Dim z3 As Double = (p1.Z + p2.Z) / 2
        Return New Point3d(x3, y3, z3)
    End Function

    Private Shared Function GetPointDistance(p1 As Point3d, p2 As Point3d) As Double
        Return GetPointDistance(p1.X, p1.Y, p1.Z, p2.X, p2.Y, p2.Z)
    End Function

    Shared Function GetPointDistance(x1 As Double, y1 As Double, z1 As Double, x2 As Double, y2 As Double, z2 As Double) As Double
        Return Math.Sqrt(Math.Pow(x1 - x2, 2) + Math.Pow(y1 - y2, 2) + Math.Pow(z1 - z2, 2))
    End Function

    ''' <summary>
    ''' Works like the midpoint overload but uses GetRatePoint. A rate of 1 gives the start point, 0
    ''' gives the end point, and 0.5 gives the midpoint.
    ''' </summary>
    Shared Function GetLineTypeTextLocationOfAlongLine(pipeId As ObjectId, lineToSpace As Double, textSize As SdoSize, offsetX As Double,
                                     ByRef textAngel As Double, rate As Double) As Point3d
        Dim sdoPoint = New Point3d()
        Using ent As DBObject = pipeId.GetObject(OpenMode.ForRead)
            If TypeOf ent Is Polyline3d Then
                Using pl As Polyline3d = CType(pipeId.GetObject(OpenMode.ForRead), Polyline3d)
                    sdoPoint = GetRatePoint(pl.StartPoint, pl.EndPoint, rate)
                End Using
            ElseIf TypeOf ent Is Arc Then
                Using pl As Arc = CType(pipeId.GetObject(OpenMode.ForRead), Arc)
                    sdoPoint = GetRatePoint(pl.StartPoint, pl.EndPoint, rate)
                End Using
            End If
        End Using

        Return sdoPoint
    End Function

    ''' <summary>
    ''' Interpolates from p2 toward p1, so with p1.X 10, p2.X 0 and rate 0.25, X is 2.5.
    ''' </summary>
    Private Shared Function GetRatePoint(p1 As Point3d, p2 As Point3d, rate As Double) As Point3d
        Dim x3 As Double = (p1.X - p2.X) * rate + p2.X
        Dim y3 As Double = (p1.Y - p2.Y) * rate + p2.Y
        Dim z3 As Double = (p1.Z - p2.Z) * rate + p2.Z
        Return New Point3d(x3, y3, z3)
    End Function

    ''' <summary>
    ''' Flattens a planar point into 3D at the given depth, which is 0 by default.
    ''' </summary>
    Private Shared Function SdoPointToPoint3d(pt As SdoPoint, Optional depth As Double = 0) As Point3d
        Return New Point3d(pt.X, pt.Y, depth)
    End Function

    Private Const _leakDetectorOuSize As Decimal = 10
    Private Const _leakDetectorIuSize As Decimal = 5
End Class

''' <summary>
''' A serializable value holding a planar location and a height. The copy constructor copies both
''' fields.
''' </summary>
<Serializable()>
Public Structure PipeLineVertex

    Public Sub New(location As SdoPoint, height As Decimal)
        Me.New()
        Me.Location = location
        Me.Height = height
    End Sub

    Public Sub New(source As PipeLineVertex)
        Me.New()
        Location = source.Location
        Height = source.Height
    End Sub

    Public Location As SdoPoint
    Public Height As Decimal
End Structure

<Serializable()>
Public Class PipeLineVertexCollection
    Inherits List(Of PipeLineVertex)

    ''' <summary>
    ''' Adds, for each consecutive pair, the planar distance plus the absolute height change, so
    ''' rises are counted as separate vertical runs. For example, (0,0) at height 0 to (3,4) at
    ''' height 2 gives 5+2=7. Empty or single-vertex lists return 0.
    ''' </summary>
    Public Function GetLength() As decimal
        Dim len As Decimal = 0
        If Count = 0 Then
            Return len
        End If

        Dim prevVertex As PipeLineVertex = Me(0)

        For i As Integer = 1 To Count - 1
            Dim current As PipeLineVertex = Me(i)
            len += CType(SdoTools.GetPointDistance(prevVertex.Location, current.Location), Decimal)

            len += Math.Abs(prevVertex.Height - current.Height)
            prevVertex = current
        Next
        Return len
    End Function
End Class
