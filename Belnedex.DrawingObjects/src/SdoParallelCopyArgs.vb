' Holds four serializable settings (a direction, a distance, a distance mode and a count) and
' turns them into one step offset. The public fields start as 右方向, 0.0, オフセット and 1, and the full
' constructor copies its arguments into them unchanged. GetOffset reads the direction and mode to
' build an SdoPoint with at most one nonzero axis.
Imports System.Windows.Forms
<Serializable()> _
Public Class SdoParallelCopyArgs
    Public Enum Directions
        右方向
        左方向
        上方向
        下方向
    End Enum
    Public Enum DistanceOptions
        オフセット
        図形サイズ加算
    End Enum
    Public Direction As Directions = Directions.右方向
    Public Distance As Double = 0.0
    Public DistanceOption As DistanceOptions = DistanceOptions.オフセット
    ''' <summary>
    ''' GetOffset does not read CopyCount, and no range is enforced on it.
    ''' </summary>
    Public CopyCount As Integer = 1

    Public Sub New()
    End Sub

    Public Sub New(ByVal direction As Directions, ByVal interval As Double, ByVal intervalOption As DistanceOptions, ByVal copyCount As Integer)
        Me.Direction = direction
        Me.Distance = interval
        Me.DistanceOption = intervalOption
        Me.CopyCount = copyCount
    End Sub


    ''' <summary>
    ''' shapesRectRegion is read only in the 図形サイズ加算 branch.
    ''' </summary>
    Public Function GetOffset(ByVal shapesRectRegion As SdoRectRegion) As SdoPoint
        Dim p As New SdoPoint(0, 0)
        ' Distance keeps its sign, so a negative value reverses the step: -5 with 右方向 gives X -5.
        If Me.DistanceOption = DistanceOptions.オフセット Then
            ' 左方向 gives -X, 下方向 -Y and 上方向 +Y. Any other value, including 右方向, gives +X.
            Select Case Me.Direction
                Case Directions.左方向
                    p.X = -Me.Distance
                    p.Y = 0.0
                Case Directions.下方向
                    p.X = 0.0
                    p.Y = -Me.Distance
                Case Directions.上方向
                    p.X = 0.0
                    p.Y = Me.Distance
                Case Else
                    p.X = Me.Distance
                    p.Y = 0.0
            End Select
        Else
            ' The gap is added to the region's size. With Width 30, Distance 5 and 左方向, X is -35.
            With shapesRectRegion
                Select Case Me.Direction
                    Case Directions.左方向
                        p.X = -(.Width + Me.Distance)
                        p.Y = 0.0
                    Case Directions.下方向
                        p.X = 0.0
                        ' With Height 20, Distance 5 and 下方向, Y is -25.
                        p.Y = -(.Height + Me.Distance)
                    Case Directions.上方向
                        p.X = 0.0
                        p.Y = .Height + Me.Distance
                    Case Else
                        ' With Width 30 and Distance 5 under 右方向, X is 35, one region width plus
                        ' the gap.
                        p.X = .Width + Me.Distance
                        p.Y = 0.0
                End Select
            End With
        End If
        Return p
    End Function

End Class
