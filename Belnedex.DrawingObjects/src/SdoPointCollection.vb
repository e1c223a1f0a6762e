' Keeps an ordered list of SdoPoint in a public backing array, Item, whose length is the capacity,
' while _count marks how many leading slots are in use. Adding grows the capacity through
' AddAllocate, which doubles it; Insert and Remove shift the tail with Array.Copy. On this storage
' sit exact or tolerance-based lookups, geometric queries (bounding box, nearest point, longest
' segment, total length, distance sort, cyclic comparison), in-place transforms, and conversions
' to lines, bytes, XML and, in WPF builds, media points and geometry. Each loop is bounded by
' _count, never by Item.Length.
Imports System.Xml
Imports System.Windows

<Serializable()> _
Public Class SdoPointCollection

    ''' <summary>
    ''' Item.Length is the capacity, not the count. Slots at or beyond Count hold stale or default
    ''' points and must not be read as data.
    ''' </summary>
    Public Item() As SdoPoint
    Private _count As Integer
    Public Sub New()
        MyBase.New()
        ReDim Me.Item(-1)
        Me._count = 0
    End Sub

    ''' <summary>
    ''' Pre-sizes the backing array to allocateSize while the count stays 0, which avoids regrowth
    ''' when the final size is known.
    ''' </summary>
    Public Sub New(ByVal allocateSize As Integer)
        MyBase.New()
        ReDim Me.Item(-1)
        Me._count = 0
        Me.Clear(allocateSize)
    End Sub

    Public Sub New(ByVal source As SdoPointCollection)
        MyBase.New()
        ReDim Me.Item(-1)
        Me._count = 0
        Me.Import(source)
    End Sub

    Public Sub New(ByVal parent As XmlElement)
        MyBase.New()
        ReDim Me.Item(-1)
        Me._count = 0
        Me.LoadXml(parent)
    End Sub

    Public Sub New(ByVal bytes As Byte(), ByRef startIndex As Integer)
        MyBase.New()
        ReDim Me.Item(-1)
        Me._count = 0
        Me.FromBytes(bytes, startIndex)
    End Sub

#If WPF Then
    Public Sub New(ByVal ps As Media.PointCollection)
        Me.New(ps, False)
    End Sub
    Public Sub New(ByVal ps As Media.PointCollection, ByVal isRound As Boolean)
        MyBase.New()
        ReDim Me.Item(-1)
        Me._count = 0
        If ps Is Nothing = False AndAlso ps.Count > 0 Then
            Dim inx As Integer
            For inx = 0 To ps.Count - 1
                If isRound = True Then
                    Me.Add(SdoPoint.GetRoundPointValue(ps(inx).X), SdoPoint.GetRoundPointValue(ps(inx).Y))
                Else
                    Me.Add(ps(inx).X, ps(inx).Y)
                End If
            Next inx
        End If
    End Sub
#End If

    Public Function Clone() As SdoPointCollection
        Return New SdoPointCollection(Me)
    End Function

#Region "Public Method - 基本操作"

    ''' <summary>
    ''' Sets the capacity to exactly allocateSize, shrinking and truncating if needed. A size of 0
    ''' or less leaves an empty array. _count is not touched, so each caller must keep _count no
    ''' larger than the new length.
    ''' </summary>
    Private Sub Allocate(ByVal allocateSize As Integer)
        If allocateSize <= 0 Then
            If Me.Item Is Nothing Then
                ReDim Me.Item(-1)
            Else
                ReDim Preserve Me.Item(-1)
            End If
        Else
            If Me.Item Is Nothing Then
                ReDim Me.Item(allocateSize - 1)
            Else
                If allocateSize <> Me.Item.Length Then
                    ReDim Preserve Me.Item(allocateSize - 1)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Guarantees one free slot before a write at index _count. When the array is full it grows to
    ''' twice the count after the add; for example, a count of 3 in a full array of length 3 becomes
    ''' a capacity of 8.
    ''' </summary>
    Private Sub AddAllocate()
        If Me.Item Is Nothing Then
            Me.Allocate(1)
            Exit Sub
        End If
        If Me._count + 1 > Me.Item.Length Then
            Me.Allocate((Me._count + 1) * 2)
        End If
    End Sub

    Public Sub Clear()
        Me.Clear(0)
    End Sub
    ''' <summary>
    ''' Resets the count and sets the capacity to exactly allocateSize, discarding the old contents.
    ''' </summary>
    Public Sub Clear(ByVal allocateSize As Integer)
        Me.Allocate(allocateSize)
        Me._count = 0
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return Me._count
        End Get
    End Property

    ''' <summary>
    ''' Copies the whole backing array, including slack slots, so this collection takes on the
    ''' source's capacity as well as its count. A Nothing source, or one with no array, leaves this
    ''' collection empty.
    ''' </summary>
    Public Sub Import(ByVal source As SdoPointCollection)
        If source Is Nothing OrElse source.Item Is Nothing Then
            Me.Allocate(0)
            Me._count = 0
        Else
            Me.Allocate(source.Item.Length)
            Array.Copy(source.Item, Me.Item, source.Item.Length)
            Me._count = source.Count
        End If
    End Sub

    ''' <summary>
    ''' The comparison is order-sensitive and uses the point tolerance. A Nothing source, or a
    ''' different count, returns False.
    ''' </summary>
    Public Function IsEquals(ByVal source As SdoPointCollection) As Boolean
        Dim ret As Boolean = False
        If source Is Nothing = False AndAlso Me._count = source.Count Then
            ret = True
            Dim i As Integer
            For i = 0 To Me._count - 1
                If Me.Item(i).Identical(source.Item(i)) = False Then
                    ret = False
                    Exit For
                End If
            Next i
        End If
        Return ret
    End Function

    ''' <summary>
    ''' With tolerance, Identical is used. Without it, Array.IndexOf uses the structure's default
    ''' field-by-field equality over the whole backing array, so a hit at or beyond _count (a stale
    ''' slot) is rejected.
    ''' </summary>
    Public Function Contains(ByVal p As SdoPoint, ByVal tolerance As Boolean) As Boolean
        Dim ret As Boolean = False
        If tolerance = True Then
            Dim i As Integer
            For i = 0 To Me._count - 1
                If Me.Item(i).Identical(p) = True Then
                    ret = True
                    Exit For
                End If
            Next i
        Else
            Dim inx As Integer = Array.IndexOf(Me.Item, p)
            If inx >= 0 AndAlso inx < Me._count Then
                ret = True
            End If
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Returns the first matching index, or -1. In the exact branch a "not found" result of -1
    ''' passes the inx &lt; _count check unchanged.
    ''' </summary>
    Public Function IndexOf(ByVal p As SdoPoint, ByVal tolerance As Boolean) As Integer
        Dim ret As Integer = -1
        If tolerance = True Then
            Dim i As Integer
            For i = 0 To Me._count - 1
                If Me.Item(i).Identical(p) = True Then
                    ret = i
                    Exit For
                End If
            Next i
        Else
            Dim inx As Integer = Array.IndexOf(Me.Item, p)
            If inx < Me._count Then
                ret = inx
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Writing through With on the array element changes the slot in place, because array elements
    ''' are variables rather than copies.
    ''' </summary>
    Public Sub Add(ByVal x As Double, ByVal y As Double)
        Me.AddAllocate()
        With Me.Item(Me._count)
            .X = x
            .Y = y
        End With
        Me._count += 1
    End Sub
    Public Sub Add(ByRef p As SdoPoint)
        Me.AddAllocate()
        Me.Item(Me._count) = p
        Me._count += 1
    End Sub
    ''' <summary>
    ''' The loop bound is read once. Passing this collection as ps therefore appends exactly one
    ''' copy of its current points.
    ''' </summary>
    Public Sub AddRange(ByVal ps As SdoPointCollection)
        With ps
            Dim inx As Integer
            For inx = 0 To ._count - 1
                Me.Add(.Item(inx))
            Next inx
        End With
    End Sub

    Public Sub AddRange(ByVal ps As IEnumerable(Of SdoPoint))
        For Each p As SdoPoint In ps
            Me.Add(p)
        Next p
    End Sub
    ''' <summary>
    ''' Adds p only when it is not already present under the chosen comparison, so merging keeps the
    ''' list free of that point.
    ''' </summary>
    Public Sub Merge(ByVal p As SdoPoint, ByVal tolerance As Boolean)
        If Me.Contains(p, tolerance) = False Then
            Me.Add(p)
        End If
    End Sub
    Public Sub Merge(ByVal ps As SdoPointCollection, ByVal tolerance As Boolean)
        With ps
            Dim i As Integer
            For i = 0 To ._count - 1
                Me.Merge(.Item(i), tolerance)
            Next i
        End With
    End Sub

    Public Sub Insert(ByVal index As Integer, ByRef p As SdoPoint)
        Me.Insert(index, p.X, p.Y)
    End Sub
    ''' <summary>
    ''' AddAllocate runs first so that the one-slot tail shift always has room. Example: with a
    ''' count of 3, inserting at 1 copies 2 points from 1 to 2 and then writes slot 1. An index
    ''' equal to Count appends, and the index must lie within 0 through Count.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByVal x As Double, ByVal y As Double)
        Me.AddAllocate()
        If Me._count > 0 Then
            Array.Copy(Me.Item, index, Me.Item, index + 1, Me._count - index)
        End If
        With Me.Item(index)
            .X = x
            .Y = y
        End With
        Me._count += 1
    End Sub
    ''' <summary>
    ''' Shifts the tail down by one and leaves the last old slot stale. Example: with a count of 4,
    ''' removing 1 copies 2 points from 2 to 1.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        If Me._count > 0 Then
            Array.Copy(Me.Item, index + 1, Me.Item, index, Me._count - index - 1)
            Me._count -= 1
        End If
    End Sub
    ''' <summary>
    ''' The copy length simplifies to _count - index - removeCount. Example: with a count of 6,
    ''' index 1 and removeCount 2, this copies 3 points from 3 to 1 and the count becomes 4.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer, ByVal removeCount As Integer)
        If Me._count > 0 AndAlso removeCount > 0 Then
            Array.Copy(Me.Item, index + removeCount, Me.Item, index, Me._count - index - 1 - (removeCount - 1))
            Me._count -= removeCount
        End If
    End Sub

    Public Sub Offset(ByRef dp As SdoPoint)
        Me.Offset(dp.X, dp.Y)
    End Sub
    Public Sub Offset(ByVal dx As Double, ByVal dy As Double)
        Dim i As Integer
        For i = 0 To Me._count - 1
            Me.Item(i).Offset(dx, dy)
        Next i
    End Sub
    Public Sub RoundPoint()
        Dim i As Integer
        For i = 0 To Me._count - 1
            Me.Item(i).RoundPoint()
        Next i
    End Sub

#End Region

#Region "Public Method - 取得"

    Public Function GetRectRegion() As SdoRectRegion
        Return GetRectRegion(0)
    End Function
    ''' <summary>
    ''' Builds the min/max box of the used points and then widens each side by half the line width.
    ''' Example: (0,0) and (4,2) with lineWidth 2 give (-1,-1)-(5,3). An empty collection yields a
    ''' box around the origin, widened the same way.
    ''' </summary>
    Public Function GetRectRegion(ByVal lineWidth As Double) As SdoRectRegion
        Dim ret As New SdoRectRegion(0, 0, 0, 0)
        If Me._count > 0 Then
            Dim inx As Integer
            ret.X1 = Me.Item(0).X
            ret.Y1 = Me.Item(0).Y
            ret.X2 = Me.Item(0).X
            ret.Y2 = Me.Item(0).Y
            For inx = 1 To Me._count - 1
                If Me.Item(inx).X < ret.X1 Then ret.X1 = Me.Item(inx).X
                If Me.Item(inx).Y < ret.Y1 Then ret.Y1 = Me.Item(inx).Y
                If Me.Item(inx).X > ret.X2 Then ret.X2 = Me.Item(inx).X
                If Me.Item(inx).Y > ret.Y2 Then ret.Y2 = Me.Item(inx).Y
            Next
        End If
        If lineWidth <> 0 Then
            Dim lineWidth2 As Double = lineWidth / 2
            ret.X1 -= lineWidth2
            ret.Y1 -= lineWidth2
            ret.X2 += lineWidth2
            ret.Y2 += lineWidth2
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Ties keep the earliest index because the test is strict. An empty collection returns -1.
    ''' </summary>
    Public Function GetNearPointIndex(ByVal p As SdoPoint) As Integer
        Dim ret As Integer = -1
        If Me._count > 0 Then
            Dim inx As Integer
            ret = 0
            Dim nl As Double = SdoTools.GetPointDistance(p, Me.Item(0))
            For inx = 1 To Me._count - 1
                Dim l As Double = SdoTools.GetPointDistance(p, Me.Item(inx))
                If l < nl Then
                    nl = l
                    ret = inx
                End If
            Next inx
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Returns the index of the start point of the longest segment. When close is True, the closing
    ''' segment counts as starting at _count-1. Example: (0,0),(3,0),(3,4) gives 1 when open
    ''' (lengths 3 and 4) and 2 when closed (closing length 5). If every segment has zero length,
    ''' the result stays 0.
    ''' </summary>
    Public Function GetMaxDistancePointIndex(ByVal close As Boolean) As Integer
        Dim ret As Integer = -1
        If Me._count > 0 Then
            ret = 0
            Dim ml As Double = 0
            Dim inx As Integer
            For inx = 0 To Me._count - 2
                Dim l As Double = SdoTools.GetPointDistance(Me.Item(inx), Me.Item(inx + 1))
                If l > ml Then
                    ml = l
                    ret = inx
                End If
            Next inx
            If close = True Then
                Dim l As Double = SdoTools.GetPointDistance(Me.Item(Me._count - 1), Me.Item(0))
                If l > ml Then
                    ml = l
                    ret = Me._count - 1
                End If
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' The end index wraps to 0 so that the closing segment pairs the last point with the first. An
    ''' empty collection returns a zero-length line at the origin.
    ''' </summary>
    Public Function GetMaxDistanceLine(ByVal close As Boolean) As SdoLine
        Dim ret As New SdoLine(New SdoPoint(0, 0), New SdoPoint(0, 0))
        Dim inx As Integer = Me.GetMaxDistancePointIndex(close)
        If inx >= 0 Then
            ret.P1 = Me.Item(inx)
            inx += 1
            If inx >= Me._count Then
                inx = 0
            End If
            ret.P2 = Me.Item(inx)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Selection sort by distance from basePoint, nearest first. It takes quadratic time and is not
    ''' stable for equal distances.
    ''' </summary>
    Public Sub Sort(ByVal basePoint As SdoPoint)
        Dim i As Integer
        For i = 0 To Me._count - 2
            Dim l As Double = SdoTools.GetPointDistance(basePoint, Me.Item(i))
            Dim minimumPointIndex As Integer = i
            Dim j As Integer
            For j = i + 1 To Me._count - 1
                Dim tl As Double = SdoTools.GetPointDistance(basePoint, Me.Item(j))
                If tl < l Then
                    l = tl
                    minimumPointIndex = j
                End If
            Next j
            If minimumPointIndex <> i Then
                Dim p As SdoPoint = Me.Item(i)
                Me.Item(i) = Me.Item(minimumPointIndex)
                Me.Item(minimumPointIndex) = p
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Sorts only the used slots, using SdoPoint.CompareTo (X, then Y, with no tolerance).
    ''' </summary>
    Public Sub Sort()
        Array.Sort(Me.Item, 0, Me._count)
    End Sub

    ''' <summary>
    ''' Checks, with tolerance, whether ps equals this collection rotated to some start index, in
    ''' the same direction. Example: A,B,C against B,C,A matches at i=1, then ix walks to C and
    ''' wraps to A. Two empty collections are equal.
    ''' </summary>
    Public Function ShiftCompare(ByVal ps As SdoPointCollection) As Boolean
        Dim ret As Boolean = False
        If Me._count = 0 AndAlso ps.Count = 0 Then
            ret = True
        ElseIf Me._count = ps.Count Then
            Dim i As Integer
            For i = 0 To Me._count - 1
                If Me.Item(i).Identical(ps.Item(0)) = True Then
                    Dim ix As Integer = i + 1
                    ret = True
                    Dim j As Integer
                    For j = 1 To ps.Count - 1
                        If ix >= Me._count Then
                            ix = 0
                        End If
                        If Me.Item(ix).Identical(ps.Item(j)) = False Then
                            ret = False
                            Exit For
                        End If
                        ix += 1
                    Next j
                    If ret = True Then
                        Exit For
                    End If
                End If
            Next i
        End If
        Return ret
    End Function

#End Region

    ''' <summary>
    ''' Collapses each run of adjacent Identical points to the run's first point, working from the
    ''' end backwards. Each earlier point is compared with the run's last point (inx), not with its
    ''' own neighbour. Example: A, A', A'', B becomes A, B through Remove(1, 2). Equal points that
    ''' are not adjacent, such as a closing point equal to the first, are kept.
    ''' </summary>
    Public Sub Optimize()
        Dim inx As Integer = Me._count - 1
        Dim tInx As Integer
        While inx >= 1
            tInx = inx
            While tInx > 0 AndAlso Me.Item(inx).Identical(Me.Item(tInx - 1))
                tInx -= 1
            End While
            If inx <> tInx Then
                Me.Remove(tInx + 1, inx - tInx)
                inx = tInx
            End If
            inx -= 1
        End While
    End Sub

    ''' <summary>
    ''' A zero angle skips every point. pin is passed ByRef but is only read.
    ''' </summary>
    Public Sub Rotation(ByRef pin As SdoPoint, ByVal angle As Double)
        If angle = 0 Then
            Exit Sub
        End If
        Dim i As Integer
        For i = 0 To Me._count - 1
            Me.Item(i) = SdoTools.GetRotationPoint(Me.Item(i), pin, angle)
        Next i
    End Sub

    ''' <summary>
    ''' Returns the length of the open polyline, without a closing segment. It is 0 for fewer than
    ''' two points.
    ''' </summary>
    Public Function GetTotalDistance() As Double
        Dim ret As Double = 0
        Dim i As Integer
        For i = 0 To Me._count - 2
            ret += SdoTools.GetPointDistance(Me.Item(i), Me.Item(i + 1))
        Next i
        Return ret
    End Function
    ''' <summary>
    ''' A single point counts as closed, since it is compared with itself.
    ''' </summary>
    Public Function IsClosed() As Boolean
        Dim ret As Boolean = False
        If Me._count > 0 AndAlso Me.Item(0).Identical(Me.Item(Me._count - 1)) Then
            ret = True
        End If
        Return ret
    End Function

    Public Function ToPolygonLineList() As List(Of SdoLine)
        Return Me.ToLineList(True)
    End Function
    ''' <summary>
    ''' With close set and only one point, the result holds one zero-length line from that point to
    ''' itself. An empty collection always yields an empty list.
    ''' </summary>
    Public Function ToLineList(ByVal close As Boolean) As List(Of SdoLine)
        Dim ret As New List(Of SdoLine)
        Dim i As Integer
        For i = 0 To Me._count - 2
            ret.Add(New SdoLine(Me.Item(i), Me.Item(i + 1)))
        Next i
        If close = True AndAlso Me._count > 0 Then
            ret.Add(New SdoLine(Me.Item(Me._count - 1), Me.Item(0)))
        End If
        Return ret
    End Function

    ''' <summary>
    ''' The layout is the count followed by each point's X and Y. Capacity is not stored, so
    ''' FromBytes rebuilds exactly _count slots' worth of data.
    ''' </summary>
    Public Function ToBytes() As Byte()
        Dim buf As New List(Of Byte)
        buf.AddRange(Utilities.SerializeTools.ToBytes(Me._count))
        Dim i As Integer
        For i = 0 To Me._count - 1
            buf.AddRange(Me.Item(i).ToBytes)
        Next i
        Return buf.ToArray
    End Function
    ''' <summary>
    ''' Clear drops the capacity to 0 first, and each point then advances the shared startIndex as
    ''' it is read.
    ''' </summary>
    Public Sub FromBytes(ByVal bytes As Byte(), ByRef startIndex As Integer)
        Me.Clear()
        Dim i As Integer
        Dim maxCount As Integer = Utilities.SerializeTools.ToInteger(bytes, startIndex)
        For i = 0 To maxCount - 1
            Me.Add(New SdoPoint(bytes, startIndex))
        Next i
    End Sub

    ''' <summary>
    ''' Only child elements named "Item" are read, in document order, each carrying X and Y
    ''' attributes.
    ''' </summary>
    Public Sub LoadXml(ByVal parent As XmlElement)
        Me.Clear()
        Dim xNode As XmlElement
        For Each xNode In parent.ChildNodes
            If xNode.Name = "Item" Then
                Dim p As New SdoPoint(xNode)
                Me.Add(p)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes one Item element per point. The caller must already have opened the enclosing
    ''' element.
    ''' </summary>
    Public Sub WriteXml(ByVal writer As Xml.XmlWriter, ByVal args As SdoWriteXmlIOArgs)
        Dim i As Integer
        For i = 0 To Me._count - 1
            writer.WriteStartElement("Item")
            Me.Item(i).WriteXml(writer, args)
            writer.WriteEndElement()
        Next i
    End Sub

#If WPF Then
    Public Function ToMediaPoints() As Point()
        Return Me.ToMediaPoints(False)
    End Function
    ''' <summary>
    ''' With isRound set, each coordinate is rounded to four decimals through SdoPoint's rounding
    ''' helpers.
    ''' </summary>
    Public Function ToMediaPoints(ByVal isRound As Boolean) As Point()
        Dim buf As New List(Of Point)
        Dim inx As Integer
        For inx = 0 To Me._count - 1
            If isRound = True Then
                buf.Add(New Point(Me.Item(inx).ToRoundX, Me.Item(inx).ToRoundY))
            Else
                buf.Add(New Point(Me.Item(inx).X, Me.Item(inx).Y))
            End If
        Next
        If Me.IsClosed = True Then
            If Me._count > 0 AndAlso Me.Item(0).Identical(Me.Item(Me._count - 1)) = False Then
                buf.Add(New Point(buf(0).X, buf(0).Y))
            End If
        End If
        Return buf.ToArray
    End Function

    Public Function ToMediaGeometry() As Media.Geometry
        Return Me.ToMediaGeometry(False, False)
    End Function
    Public Function ToMediaGeometry(ByVal isClosed As Boolean) As Media.Geometry
        Return Me.ToMediaGeometry(isClosed, False)
    End Function
    ''' <summary>
    ''' An empty collection returns Nothing. Otherwise the figure starts at the first point, uses
    ''' the Nonzero fill rule, and is frozen when possible, which makes it immutable and usable
    ''' across threads.
    ''' </summary>
    Public Function ToMediaGeometry(ByVal isClosed As Boolean, ByVal isRound As Boolean) As Media.Geometry
        Dim ret As Media.PathGeometry = Nothing
        If Me._count <> 0 Then
            Dim ps() As Point = ToMediaPoints(isRound)
            Dim lineSegment As New Media.PolyLineSegment(ps, False)
            Dim pathFigure As New Media.PathFigure(ps(0), New Media.PathSegment() {lineSegment}, isClosed)
            ret = New Media.PathGeometry
            ret.FillRule = Media.FillRule.Nonzero
            ret.Figures.Add(pathFigure)
            If ret.CanFreeze = True Then
                ret.Freeze()
            End If
        End If
        Return ret
    End Function
#End If

End Class
