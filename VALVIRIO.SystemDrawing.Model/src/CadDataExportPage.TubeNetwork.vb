' Builds the point path of a tube between two connection points so that every segment runs
' horizontally or vertically. When the points differ in both X and Y, it adds one or two corner
' points, chosen by whether each end is on a side.
Imports System.Data.OleDb

Imports C1.Win.C1FlexGrid

Imports Belnedex.CadDrawing


Imports Belnedex.DrawingObjects
Imports ST.Library.UI.NodeEditor
Imports ST.Library
Imports ST.SystemDrawing.Model

Partial Public Class CadDataExportPage

#Region "Contructor"

#End Region

#Region "Tube Network"

    ''' <summary>
    ''' The result always starts with startPoint and ends with endPoint. If the two points share X
    ''' or Y, only those two points are returned.
    ''' </summary>
    Private Function CreateTubePoint(ByVal startPoint As SdoPoint, ByVal isSideStart As Boolean, ByVal endPoint As SdoPoint, ByVal isSideEnd As Boolean) As List(Of SdoPoint)
        Dim newList As New List(Of SdoPoint)
        newList.Add(startPoint)
        If startPoint.Y <> endPoint.Y AndAlso startPoint.X <> endPoint.X Then
            If isSideStart Then '起点面状设备
                If isSideEnd Then '终点面状设备
                    ' When both ends are on sides, the path leaves horizontally and turns at the
                    ' middle X. For example, (0,0) to (10,4) with midpoint (5,2) gives (5,0) and
                    ' then (5,4).
                    Dim midPoint As SdoPoint = SdoTools.GetMiddlePoint(startPoint, endPoint)
                    newList.Add(New SdoPoint(midPoint.X, startPoint.Y))
                    newList.Add(New SdoPoint(midPoint.X, endPoint.Y))
                Else
                    ' When only the start is on a side, one corner at the end's X and the start's
                    ' Y gives a horizontal run followed by a vertical run.
                    newList.Add(New SdoPoint(endPoint.X, startPoint.Y))
                End If
            Else
                If isSideEnd Then '终点面状设备
                    newList.Add(New SdoPoint(startPoint.X, endPoint.Y))
                Else
                    ' When neither end is on a side, the path leaves vertically and turns at the
                    ' middle Y. Using the same example, this gives (0,2) and then (10,2).
                    Dim midPoint As SdoPoint = SdoTools.GetMiddlePoint(startPoint, endPoint)
                    newList.Add(New SdoPoint(startPoint.X, midPoint.Y))
                    newList.Add(New SdoPoint(endPoint.X, midPoint.Y))
                End If
            End If
        End If
        newList.Add(endPoint)
        Return newList
    End Function

#End Region

End Class
