' Represents a filled polygon made of one outline and zero or more hole polygons, and converts it
' to and from WPF geometry. The outline lives in Points and the holes in ChildPoints, and
' ChildPointCount tells every loop how many holes to visit, so the two must agree whenever either
' is assigned directly. Area, Offset, IsEquals, Clone and ToMediaGeometry each handle the outline
' first and then each hole in index order. FromMediaGeometry goes the other way: it groups the
' closed figures of a geometry into separate regions, each with its own outline and holes.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.runtime.InteropServices
Imports System.Collections.Generic
Imports System.Windows.Media

'
' Region化とは
'     ジオメトリ達を和集合(Union)して一つのPathにまとめること
'#########################################################################

<Serializable()> Public Class SdoRegion

#Region "コンストラクタ"

    Public Sub New()

        '頂点群を作成
        Me.Points = New SdoPointCollection()

        '子供リージョンを作成
        Me.ChildPoints = New SdoPointCollection(-1) {}

        '子供リージョン数を設定
        Me.ChildPointCount = 0

    End Sub

    ''' <summary>
    ''' Passes the source's outline, hole array and count to the full constructor; sourceRegion must
    ''' not be Nothing.
    ''' </summary>
    Public Sub New(ByVal sourceRegion As SdoRegion)

        Me.New(sourceRegion.Points, sourceRegion.ChildPoints, sourceRegion.ChildPointCount)

    End Sub

    ''' <summary>
    ''' Builds a region with no holes. Passing Nothing for the hole array is harmless here because a
    ''' count of 0 takes the branch that never reads it.
    ''' </summary>
    Public Sub New(ByVal outlinePoints As SdoPointCollection)

        Me.New(outlinePoints, Nothing, 0)

    End Sub

    ''' <summary>
    ''' Only the first childPointCount entries of childPoints are read. When childPoints is Nothing
    ''' but the count is positive, that many empty hole collections are made instead; for example
    ''' (outline, Nothing, 2) gives two empty holes and ChildPointCount 2.
    ''' </summary>
    Public Sub New( _
        ByVal outlinePoints As SdoPointCollection, _
        ByVal childPoints As SdoPointCollection(), _
        ByVal childPointCount As Integer _
        )

        Dim N As Integer

        '新しく頂点群を作成してコピー
        Me.Points = New SdoPointCollection(outlinePoints)

        '子供リージョンが無い場合
        If childPointCount = 0 Then

            '子供頂点群を作成
            Me.ChildPoints = New SdoPointCollection(-1) {}

        '子供リージョンが有る場合
        Else

            '一時リスト
            Dim tmpCpList As New List(Of SdoPointCollection)

            '子供頂点群をコピー
            For N = 0 To childPointCount - 1

                If childPoints Is Nothing = False Then
                    tmpCpList.Add(New SdoPointCollection(childPoints(N)))
                Else
                    tmpCpList.Add(New SdoPointCollection())
                End If

            Next

            '子供リージョンを設定
            Me.ChildPoints = tmpCpList.ToArray()

        End If

        '子供リージョン数を設定
        Me.ChildPointCount = childPointCount

    End Sub

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' Subtracts the absolute area of every hole from the absolute area of the outline and divides
    ''' by 1,000,000, so the winding direction of each polygon cannot flip a sign. Example: a 2000
    ''' by 1000 outline (2,000,000) with one 1000 by 1000 hole (1,000,000) gives (2,000,000 -
    ''' 1,000,000) / 1,000,000 = 1.
    ''' </summary>
    Public ReadOnly Property Area() As Double
        Get

            '面積をmm2単位で取得
            Dim dstArea As Double = _
                Math.Abs(SdoTools.GetPolygonArea(Points))

            For childN As Integer = 0 To ChildPointCount - 1
                dstArea -= _
                    Math.Abs(SdoTools.GetPolygonArea(ChildPoints(childN)))
            Next

            '戻り値を設定
            Area = dstArea / 1000000

        End Get
    End Property

#End Region

#Region "イニシャライズ"

    ''' <summary>
    ''' Builds the copy through the full constructor, then replaces each of the result's first
    ''' ChildPointCount hole entries with a Clone of that entry.
    ''' </summary>
    Public Function Clone() As SdoRegion

        '複製を作成
        Dim result As New SdoRegion(Points.Clone(), Me.ChildPoints.Clone(), Me.ChildPointCount)

        For childN As Integer = 0 To result.ChildPointCount - 1

            result.ChildPoints(childN) = result.ChildPoints(childN).Clone()

        Next

        '戻り値を設定
        Clone = result

    End Function

#End Region

#Region "ムーブ"

    ''' <summary>
    ''' Forwards the X and Y of dp to the numeric overload.
    ''' </summary>
    Public Sub Offset(ByRef dp As SdoPoint)

        Me.Offset(dp.X, dp.Y)

    End Sub

    ''' <summary>
    ''' Moves the outline and each of the first ChildPointCount holes by the same dx and dy, so the
    ''' holes keep their position relative to the outline.
    ''' </summary>
    Public Sub Offset(ByVal dx As Double, ByVal dy As Double)

        Points.Offset(dx, dy)

        Dim childN As Integer
        For childN = 0 To ChildPointCount - 1
            ChildPoints(childN).Offset(dx, dy)
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Outline polygon. GetRectRegion and ToMediaGeometry allow it to be Nothing, but Area, Offset
    ''' and IsEquals read it without a check.
    ''' </summary>
    Public Points As SdoPointCollection
    ''' <summary>
    ''' Hole polygons. Loops use ChildPointCount rather than the array length, so the array must
    ''' hold at least that many entries.
    ''' </summary>
    Public ChildPoints As SdoPointCollection()
    ''' <summary>
    ''' Number of holes in use. The constructors keep it equal to the array length, but both fields
    ''' are public and FromMediaGeometry sets them one after the other.
    ''' </summary>
    Public ChildPointCount As Integer

#Region "比較"

    ''' <summary>
    ''' Returns False for Nothing, for a different outline or for a different hole count. Otherwise
    ''' it compares the holes pairwise by index, so the same holes stored in another order count as
    ''' unequal.
    ''' </summary>
    Public Function IsEquals(ByVal source As SdoRegion) As Boolean

        Dim result As Boolean = False

        If (source Is Nothing = False) AndAlso _
            Points.IsEquals(source.Points) AndAlso _
            ChildPointCount = source.ChildPointCount _
            Then

            result = True

            For childN As Integer = 0 To ChildPointCount - 1
                If ChildPoints(childN).IsEquals(source.ChildPoints(childN)) = False Then
                    result = False
                    Exit For
                End If
            Next

        End If

        '戻り値を設定
        IsEquals = result

    End Function

#End Region

    ''' <summary>
    ''' Only the outline is bounded, so holes do not widen the rectangle. With no outline, a 0,0,0,0
    ''' rectangle is returned.
    ''' </summary>
    Public Function GetRectRegion() As SdoRectRegion

        '頂点群が未設定の場合
        If Points Is Nothing Then

            'すべてが0のPointを作成
            GetRectRegion = New SdoRectRegion(0, 0, 0, 0)

        Else

            '頂点群に外接する矩形を取得
            GetRectRegion = Points.GetRectRegion()

        End If

    End Function

#Region "内部処理"

#If WPF Then
    Public Function ToMediaGeometry() As Windows.Media.Geometry
        Return ToMediaGeometry(False)
    End Function

    ''' <summary>
    ''' Converts the outline, then subtracts each hole with an Exclude CombinedGeometry, nesting one
    ''' combination per hole. A hole that converts to Nothing is skipped, and an outline that
    ''' converts to Nothing makes the result Nothing. Freezing the finished geometry makes it
    ''' immutable, which WPF requires before a Freezable can be used from another thread.
    ''' </summary>
    Public Function ToMediaGeometry(ByVal isRound As Boolean) As Windows.Media.Geometry

        Dim result As Windows.Media.Geometry = Nothing

        If Me.Points Is Nothing = False Then

            result = Me.Points.ToMediaGeometry(True, isRound)

            If result Is Nothing = False Then

                For childN As Integer = 0 To Me.ChildPointCount - 1
                    Dim childGeometry As Windows.Media.Geometry = Me.ChildPoints(childN).ToMediaGeometry(True, isRound)
                    If childGeometry Is Nothing = False Then
                        result = New Windows.Media.CombinedGeometry(GeometryCombineMode.Exclude, result, childGeometry)
                    End If
                Next

                If result.CanFreeze Then result.Freeze()

            End If

        End If

        Return result

    End Function

    Public Shared Function FromMediaGeometry(ByVal geometry As Windows.Media.Geometry) As SdoRegion()
        Return FromMediaGeometry(geometry, False)
    End Function
    ''' <summary>
    ''' Returns one region per group of related figures. The array is empty when geometry is
    ''' Nothing, when it has no outlined path, or when no figure qualifies.
    ''' </summary>
    Public Shared Function FromMediaGeometry(ByVal geometry As Windows.Media.Geometry, ByVal isRound As Boolean) As SdoRegion()

        Dim result As New List(Of SdoRegion)

        If geometry Is Nothing = False Then

            Dim childPointList As New List(Of SdoPointCollection)

            Dim outlinedPathGeometry As PathGeometry = geometry.GetOutlinedPathGeometry()
            If outlinedPathGeometry Is Nothing = False Then

                Dim waitPathGeometries As New List(Of PathGeometry)
                ' Keeps only closed figures that contain at least one non-empty PolyLineSegment.
                ' Each kept figure is wrapped in its own Nonzero PathGeometry so that figures can
                ' be tested against each other one at a time.
                For Each figure As PathFigure In outlinedPathGeometry.Figures
                    If figure.IsClosed Then
                        Dim hasLine As Boolean = False
                        For Each segment In figure.Segments
                            Dim lineSegment As PolyLineSegment = TryCast(segment, PolyLineSegment)
                            If lineSegment Is Nothing = False AndAlso lineSegment.Points.Count <> 0 Then
                                hasLine = True
                                Exit For
                            End If
                        Next
                        If hasLine Then
                            Dim figurePathGeometry As New PathGeometry()
                            figurePathGeometry.FillRule = FillRule.Nonzero
                            figurePathGeometry.Figures.Add(figure)
                            waitPathGeometries.Add(figurePathGeometry)
                        End If
                    End If
                Next

                ' Each pass takes the first waiting figure as the reference and sorts the other
                ' figures by how the reference's fill relates to them. Empty means disjoint, so
                ' the figure is set aside for a later region. FullyContains means the figure lies
                ' inside the reference and becomes a hole. FullyInside means the reference lies
                ' inside the figure, which moves to the front. Intersects puts whichever has the
                ' larger area in front. Entry 0 of collectPathGeometry becomes the outline and the
                ' rest become holes.
                Do While waitPathGeometries.Count <> 0

                    Dim temporaryPathGeometry As List(Of PathGeometry) = Nothing

                    Dim collectPathGeometry As New List(Of PathGeometry)
                    collectPathGeometry.Add(waitPathGeometries(0))
                    For index As Integer = 1 To waitPathGeometries.Count - 1
                        Select Case waitPathGeometries(0).FillContainsWithDetail(waitPathGeometries(index))
                            Case IntersectionDetail.Empty
                                If temporaryPathGeometry Is Nothing Then temporaryPathGeometry = New List(Of PathGeometry)
                                temporaryPathGeometry.Add(waitPathGeometries(index))
                            Case IntersectionDetail.Intersects
                                If waitPathGeometries(index).GetArea() > collectPathGeometry(0).GetArea() Then
                                    collectPathGeometry.Insert(0, waitPathGeometries(index))
                                Else
                                    collectPathGeometry.Add(waitPathGeometries(index))
                                End If
                            Case IntersectionDetail.FullyContains
                                collectPathGeometry.Add(waitPathGeometries(index))
                            Case IntersectionDetail.FullyInside
                                '占有する範囲が一番大きい物を先頭に
                                collectPathGeometry.Insert(0, waitPathGeometries(index))
                        End Select
                    Next

                    ' Set-aside figures were tested only against the first reference. If nothing
                    ' was set aside, this pass is the last. If the front figure changed, each
                    ' set-aside figure is retested against the new outline; it joins this group
                    ' when contained or intersecting and otherwise waits. If the front figure did
                    ' not change, the set-aside figures become the new waiting list. Every pass
                    ' removes at least the reference, so the loop ends. Example: two disjoint
                    ' squares give Empty, so the second square waits and a second pass makes it
                    ' its own region.
                    If temporaryPathGeometry Is Nothing Then
                        waitPathGeometries.Clear()
                    ElseIf collectPathGeometry(0) IsNot waitPathGeometries(0) Then
                        waitPathGeometries.Clear()
                        For index As Integer = 0 To temporaryPathGeometry.Count - 1
                            Select Case collectPathGeometry(0).FillContainsWithDetail(temporaryPathGeometry(index))
                                Case IntersectionDetail.FullyContains
                                    collectPathGeometry.Add(temporaryPathGeometry(index))
                                Case IntersectionDetail.Intersects
                                    If temporaryPathGeometry(index).GetArea() > collectPathGeometry(0).GetArea() Then
                                        collectPathGeometry.Insert(0, temporaryPathGeometry(index))
                                    Else
                                        collectPathGeometry.Add(temporaryPathGeometry(index))
                                    End If
                                Case Else
                                    waitPathGeometries.Add(temporaryPathGeometry(index))
                            End Select
                        Next
                    Else
                        waitPathGeometries = temporaryPathGeometry
                    End If

                    Dim newRegion As New SdoRegion()
                    Dim childRegion As List(Of SdoPointCollection) = Nothing
                    ' From each figure only the first non-empty PolyLineSegment is used. Geometry
                    ' 0 feeds the outline and each later geometry adds a hole, each converted with
                    ' isRound.
                    For index As Integer = 0 To collectPathGeometry.Count - 1
                        For Each figure As PathFigure In collectPathGeometry(index).Figures
                            For Each segment In figure.Segments
                                Dim lineSegment As PolyLineSegment = TryCast(segment, PolyLineSegment)
                                If lineSegment Is Nothing = False AndAlso lineSegment.Points.Count <> 0 Then
                                    If index = 0 Then
                                        newRegion.Points.Import(New SdoPointCollection(lineSegment.Points, isRound))
                                    Else
                                        If childRegion Is Nothing Then childRegion = New List(Of SdoPointCollection)
                                        childRegion.Add(New SdoPointCollection(lineSegment.Points, isRound))
                                    End If
                                    Exit For
                                End If
                            Next
                        Next
                    Next
                    ' Without holes, the new region keeps the empty array and count of 0 set by
                    ' its default constructor.
                    If childRegion Is Nothing = False Then
                        newRegion.ChildPointCount = childRegion.Count
                        newRegion.ChildPoints = childRegion.ToArray()
                    End If
                    result.Add(newRegion)

                Loop

            End If

        End If

        Return result.ToArray()

    End Function
#End If

#End Region

End Class
