' Carries the inputs of a point search. These are the current and optional previous search point,
' the shapes to skip, flags selecting which kinds of search run, the function point type and the
' allowed snaps. The copy constructor assigns each field from the source.
Imports System.Windows.Forms
<Serializable()> _
Public Class SdoSearchPointDatas
    Public SearchPrevPoint As New SdoPoint
    Public SearchPrevPointFlag As Boolean = False
    Public SearchPoint As New SdoPoint
    Public NonSearchShapes As New NonSearchShapeCollection
    Public RightAngleActionMode As Boolean = False
    Public NormalPointSearch As Boolean = False
    Public GridLineSearch As Boolean = False
    Public FunctionPointSearch As Boolean = False
    Public RightAngleNearConnectPointSearch As Boolean = False
    Public FunctionPointType As SdoFunctionPointTypes = SdoFunctionPointTypes.ConnectPoint
    Public AllowSnaps As SdoAllowSnaps = Nothing

    Public Sub New()
    End Sub

    Public Sub New(ByVal source As SdoSearchPointDatas)
        Me.SearchPrevPoint = source.SearchPrevPoint
        Me.SearchPrevPointFlag = source.SearchPrevPointFlag
        Me.SearchPoint = source.SearchPoint
        ' This assigns a reference, so the copy and the source share one NonSearchShapeCollection;
        ' Add or Clear through either one is seen by both.
        Me.NonSearchShapes = source.NonSearchShapes
        Me.RightAngleActionMode = source.RightAngleActionMode
        Me.NormalPointSearch = source.NormalPointSearch
        Me.GridLineSearch = source.GridLineSearch
        Me.FunctionPointSearch = source.FunctionPointSearch
        Me.RightAngleNearConnectPointSearch = source.RightAngleNearConnectPointSearch
        Me.FunctionPointType = source.FunctionPointType
        Me.AllowSnaps = source.AllowSnaps
    End Sub

    ''' <summary>
    ''' Set of shapes to exclude, kept as dictionary keys for fast lookup. Every stored value is
    ''' Nothing, and a Nothing shape throws, as it would for any Dictionary key.
    ''' </summary>
    Public Class NonSearchShapeCollection
        Private _items As New Dictionary(Of SdoShape, String)

        Public Function Contains(ByVal shape As SdoShape) As Boolean
            Return _items.ContainsKey(shape)
        End Function

        Public Sub Clear()
            _items.Clear()
        End Sub

        Public Sub Add(ByVal shape As SdoShape)
            ' Duplicates are skipped rather than triggering the ArgumentException that
            ' Dictionary.Add raises for an existing key.
            If Me._items.ContainsKey(shape) = False Then
                Me._items.Add(shape, Nothing)
            End If
        End Sub

        Public Sub AddRange(ByVal shapes As IEnumerable(Of SdoShape))
            For Each shape As SdoShape In shapes
                Me.Add(shape)
            Next
        End Sub
    End Class
End Class
