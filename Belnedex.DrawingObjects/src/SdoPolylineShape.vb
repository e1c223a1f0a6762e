' Represents an open or closed chain of vertices, optionally with rounded corners. RefreshBefore
' rebuilds WorkDatas from Vertexes, replacing each corner that has neighbours on both sides with
' arc points when rounding is on. It then centers the pin on the bounding rectangle of the result
' unless the pin is custom. Handle drags either move the whole shape or offset a single vertex
' chosen by handle type. MoveHandleOffset clears FunctionPoints after changing a vertex.
Imports System

''' <summary>
''' ポリラインシェイプクラス
''' </summary>
<Serializable()> _
Public Class SdoPolylineShape
    Inherits SdoShape

    ''' <summary>
    ''' ポリラインクラス新規作成
    ''' </summary>
    ''' <param name="ownerCollection">所有コレクション</param>
    ''' <param name="key">キー</param>
    ''' <param name="layerKey">レイヤーキー</param>
    Public Sub New(ByVal ownerCollection As SdoShapeCollection, ByVal key As Integer, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
        Return
    End Sub

    ''' <summary>
    ''' 形状タイプ
    ''' </summary>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.ポリライン
        End Get
    End Property

    ''' <summary>
    ''' 形状次元
    ''' </summary>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元1
        End Get
    End Property

    ''' <summary>
    ''' 図形編集ハンドル移動状態の作図図形を描画します。
    ''' </summary>
    ''' <param name="editHandle">移動する編集ハンドル</param>
    ''' <param name="d">描画引数</param>
    ''' <param name="offsetX">移動先（デバイス位置）までのデバイスオフセット値</param>
    ''' <param name="offsetY">移動先（デバイス位置）までのデバイスオフセット値</param>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then

            ' 形状移動の場合
            DrawMoving(d, offsetX, offsetY)
        Else
            With d.Device
                ' The preview offsets a point taken from this collection built from Vertexes, and
                ' draws the chain from that collection.
                Dim movedPoints As SdoPointCollection = New SdoPointCollection(Me.Vertexes)
                Dim moveIndex As Integer = 0

                ' 移動頂点座標位置
                Select Case editHandle.HandleType
                    Case SdoShapeEditHandleTypes.始点
                        moveIndex = 0
                    Case SdoShapeEditHandleTypes.終点
                        ' The end handle maps to the last vertex. Handles other than 始点 and 終点 use
                        ' their own VertexesPointIndex.
                        moveIndex = Me.Vertexes.Count - 1
                    Case Else
                        moveIndex = editHandle.VertexesPointIndex
                End Select

                ' 座標移動
                movedPoints.Item(moveIndex).Offset(offsetX, offsetY)

                ' Draws each consecutive pair. A closed polyline also gets the segment from the
                ' last vertex back to the first.
                For i As Integer = 0 To movedPoints.Count - 2
                    .DrawLine(d.DrawPen, movedPoints.Item(i), movedPoints.Item(i + 1))
                Next i

                If Me.Closed Then
                    .DrawLine(d.DrawPen, movedPoints.Item(movedPoints.Count - 1), movedPoints.Item(0))
                End If
            End With
        End If

    End Sub

    ''' <summary>
    ''' 図形編集点移動処理
    ''' </summary>
    ''' <param name="editHandle">移動する編集ハンドル</param>
    ''' <param name="offsetX">移動オフセット値</param>
    ''' <param name="offsetY">移動オフセット値</param>
    ''' <remarks></remarks>
    Public Overrides Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then

            ' 移動の場合
            MoveOffset(offsetX, offsetY)

        Else
            ' 移動頂点座標位置
            Dim moveIndex As Integer = 0
            Select Case editHandle.HandleType
                Case SdoShapeEditHandleTypes.始点
                    moveIndex = 0
                Case SdoShapeEditHandleTypes.終点
                    moveIndex = Me.Vertexes.Count - 1
                Case Else
                    moveIndex = editHandle.VertexesPointIndex
            End Select

            ' 座標移動
            Me.Vertexes.Item(moveIndex).Offset(offsetX, offsetY)

            ' ファンクション座標ポイントクリア
            FunctionPoints.Clear()
        End If

    End Sub

    ''' <summary>
    ''' 頂点座標位置を指定座標に移動します。
    ''' </summary>
    ''' <param name="vertexeIndex">移動する頂点座標配列インデックス</param>
    ''' <param name="newPoint">移動先座標</param>
    Public Overrides Sub MoveVertexePoint(ByVal vertexeIndex As Integer, ByVal newPoint As SdoPoint)

        ' Reuses the line shape's bounds-checked shared overload on this polyline's vertices.
        SdoLineShape.MoveVertexePoint(Vertexes, vertexeIndex, newPoint)
    End Sub


    ''' <summary>
    ''' ワークデータ更新前処理
    ''' </summary>
    Protected Overrides Sub RefreshBefore()

        ' WorkDatas is rebuilt from scratch each time, so no stale arc points remain.
        Me.WorkDatas.Clear()

        ' With square corners, or fewer than three vertices, no corner has two neighbours to
        ' round, so the vertices are copied as they are.
        If (VertexCornerType = SdoVertexCornerTypes.角 OrElse Me.Vertexes.Count < 3) Then

            ' 角なしの場合
            Me.WorkDatas.Import(Me.Vertexes)
        Else
            ' --- 丸み角ありの場合 ---
            Dim cornerMinCount As Integer = SdoConstants.CircleDivMinCount
            ' The arc subdivision settings come from the root when there is one, and from the
            ' library constants otherwise.
            Dim cornerMaxLength As Integer = SdoConstants.CircleDivMaxLineLength
            If Me.Root IsNot Nothing Then
                cornerMinCount = Me.Root.CircleDivMinCount
                cornerMaxLength = Me.Root.CircleDivMaxLineLength
            End If

            For i As Integer = 0 To Me.Vertexes.Count - 1
                Dim iBefore As Integer = i - 1
                Dim iNext As Integer = i + 1
                ' Only the first and last vertices can lack a neighbour. A closed shape wraps
                ' around: with 4 vertices, i=0 uses iBefore=3 and i=3 uses iNext=0. In an open
                ' shape, both ends keep an out-of-range index and are added unrounded.
                If iBefore < 0 Then

                    ' --- 前座標インデックスオーバー ---
                    If Me.Closed = True Then

                        ' 閉じた図形の場合
                        iBefore = Me.Vertexes.Count - 1
                    End If
                ElseIf iNext > Me.Vertexes.Count - 1 Then

                    ' --- 次座標インデックスオーバー ---
                    If Me.Closed = True Then

                        ' 閉じた図形の場合
                        iNext = 0
                    End If
                End If

                If iBefore >= 0 AndAlso iNext <= Me.Vertexes.Count - 1 Then

                    ' 丸み頂点座標を作成
                    Dim p1 As SdoPoint = Me.Vertexes.Item(iBefore)
                    Dim ps As SdoPoint = Me.Vertexes.Item(i)
                    Dim p2 As SdoPoint = Me.Vertexes.Item(iNext)
                    ' The corner vertex is replaced by the arc points that
                    ' CreateCircleCornerPoints builds from its two neighbours and the corner
                    ' radius.
                    Me.WorkDatas.AddRange(SdoTools.CreateCircleCornerPoints(p1, ps, p2, Me.VertexCornerRadius, cornerMinCount, cornerMaxLength))

                Else
                    ' 通常の座標を作成
                    Me.WorkDatas.Add(Me.Vertexes.Item(i))
                End If
            Next i
        End If

        If _pinType <> SdoShapePinTypes.Custom Then
            ' The pin is taken from the rounded WorkDatas, not the raw vertices, so it reflects
            ' the drawn outline.
            _pin = Me.WorkDatas.GetRectRegion.Center
        End If

    End Sub

End Class
