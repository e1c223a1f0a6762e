' Holds a shape's edit handles as a list and adds helpers that build handles from loose values or
' find one by kind or by location. The second Add overload folds a size lock into the handle kind
' before storing it. Because the elements are structures, IndexOf returns a position and GetItem
' returns a copy, so a changed handle must be written back through the list indexer.
Imports System.Xml.Serialization
''' <summary>
''' 図形編集のハンドルのコレクションを表します。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoShapeEditHandleCollection
    Inherits List(Of SdoShapeEditHandle)

#Region "コンストラクタ"
    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "基本メソッド"
    ''' <summary>
    ''' A call with (kind, point, Boolean, Boolean, Integer) binds here, where the fourth argument
    ''' is pinFlag, not sizeLocked as in the next overload; the function point is off and typed
    ''' ConnectPoint.
    ''' </summary>
    Public Overridable Overloads Sub Add(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal locked As Boolean, ByVal pinFlag As Boolean, ByVal vertexesPointIndex As Integer)
        MyBase.Add(New SdoShapeEditHandle(handleType, point, locked, pinFlag, vertexesPointIndex, False, SdoFunctionPointTypes.ConnectPoint))
    End Sub
    ''' <summary>
    ''' sizeLocked is not stored; it only changes the kind. Example: (右下, p, False, True) stores a
    ''' 移動 handle, (右下, p, True, True) keeps 右下 with MoveLocked True, and 調整点 is never rewritten.
    ''' </summary>
    Public Overridable Overloads Sub Add(ByVal handleType As SdoShapeEditHandleTypes, ByVal point As SdoPoint, ByVal moveLocked As Boolean, ByVal sizeLocked As Boolean, Optional ByVal pinFlag As Boolean = False, Optional ByVal vertexesPointIndex As Integer = -1, Optional ByVal functionPointStatus As Boolean = False, Optional ByVal functionPointType As SdoFunctionPointTypes = SdoFunctionPointTypes.ConnectPoint)
        Dim locked As Boolean = moveLocked
        If Not locked Then
            If sizeLocked Then
                If handleType <> SdoShapeEditHandleTypes.調整点 Then
                    handleType = SdoShapeEditHandleTypes.移動
                End If
            End If
        End If
        MyBase.Add(New SdoShapeEditHandle(handleType, point, locked, pinFlag, vertexesPointIndex, functionPointStatus, functionPointType))
    End Sub
    ''' <summary>
    ''' 指定されたハンドルの種類のインデックスを返します。
    ''' </summary>
    ''' <param name="handleType">検索するハンドルの種類。</param>
    ''' <returns>ハンドルの種類のインデックス。</returns>
    ''' <remarks></remarks>
    Public Overloads Function IndexOf(ByVal handleType As SdoShapeEditHandleTypes) As Integer
        ' Stays -1 when no handle has that kind; when several share the kind, the first index
        ' wins.
        Dim result As Integer = -1

        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).HandleType = handleType Then
                result = i
                Exit For
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' 指定されたハンドルの座標を持つファンクションポイントを返します。
    ''' </summary>
    ''' <param name="handleLocation">検索するハンドルの座標。</param>
    ''' <returns>ハンドルの座標を持つハンドル。</returns>
    ''' <remarks></remarks>
    Public Overloads Function GetItem(ByVal handleLocation As SdoPoint) As SdoShapeEditHandle
        ' Fallback handle of kind None at (0, 0), returned when no point matches; check HandleType
        ' to tell a miss from a hit.
        Dim result As New SdoShapeEditHandle(SdoShapeEditHandleTypes.None)

        For i As Integer = 0 To Me.Count - 1
            Dim handle As SdoShapeEditHandle = Me.Item(i)
            If handle.Point.Identical(handleLocation) Then
                result = Me.Item(i)
                Exit For
            End If
        Next
        Return result
    End Function
#End Region

End Class
