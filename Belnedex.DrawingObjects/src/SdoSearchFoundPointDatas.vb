''' <summary>
''' Holds the outcome of a point search: the shape and point found, two line points, the snap type,
''' function point details and right-angle connect points. The constructors give an empty result, a
''' result seeded with one point, or a copy of another result.
''' </summary>
<Serializable()> _
Public Class SdoSearchFoundPointDatas
    Public Shape As SdoShape = Nothing
    Public FoundPoint As New SdoPoint
    Public FoundLinePoint1 As New SdoPoint
    Public FoundLinePoint2 As New SdoPoint
    Public SnapType As SdoSnapTypes = SdoSnapTypes.None
    Public FunctionPointStatus As Boolean = False
    Public FunctionPointIndex As Integer = -1
    Public RightAngleNearConnectPoint As New SdoPoint
    Public RightAngleNearConnectPoints As List(Of SdoPoint) = Nothing

    Public Sub New()
    End Sub

    ''' <summary>
    ''' FoundLinePoint1, FoundLinePoint2 and RightAngleNearConnectPoint keep their field initializer
    ''' values. Every other field is reset, except FoundPoint, which is set.
    ''' </summary>
    Public Sub New(ByVal initFoundPoint As SdoPoint)
        Me.Shape = Nothing
        Me.FoundPoint = initFoundPoint
        Me.SnapType = SdoSnapTypes.None
        Me.FunctionPointStatus = False
        Me.FunctionPointIndex = -1
        Me.RightAngleNearConnectPoints = Nothing
    End Sub

    Public Sub New(ByVal source As SdoSearchFoundPointDatas)
        ' Shape is assigned by reference, so the copy and the source refer to the same shape
        ' object.
        Me.Shape = source.Shape
        Me.FoundPoint = source.FoundPoint
        Me.FoundLinePoint1 = source.FoundLinePoint1
        Me.FoundLinePoint2 = source.FoundLinePoint2
        Me.SnapType = source.SnapType
        Me.FunctionPointStatus = source.FunctionPointStatus
        Me.FunctionPointIndex = source.FunctionPointIndex
        Me.RightAngleNearConnectPoint = source.RightAngleNearConnectPoint
        If source.RightAngleNearConnectPoints Is Nothing = False Then
            ' The list is rebuilt as a new List, so adding or removing points in the copy leaves
            ' the source's list unchanged. A null source list stays null.
            Me.RightAngleNearConnectPoints = New List(Of SdoPoint)(source.RightAngleNearConnectPoints)
        Else
            Me.RightAngleNearConnectPoints = Nothing
        End If
    End Sub
End Class
