' Draws, previews and edits a straight segment held as two vertices. RefreshBefore copies Vertexes
' into WorkDatas and, unless the pin is custom, puts the pin at their midpoint. It must run before
' drawing, because StandardDrawShape and GetViewRectRegion read only WorkDatas items 0 and 1.
' StandardDrawShape pulls the device endpoints back where an end tip uses an adjustable arrow cap,
' draws each tip, then the line. GetViewRectRegion widens the bounds by each tip's transformed
' shapes. The shared MoveVertexePoint overload is also used by the polyline shape.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' 線形状クラス
''' </summary>
<Serializable()> _
Public Class SdoLineShape
    Inherits SdoShape

    ''' <summary>
    ''' 線形状クラス新規作成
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
            Return SdoShapeTypes.線分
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
    ''' 図形描画処理
    ''' </summary>
    ''' <param name="shape">描画図形</param>
    ''' <param name="d">描画引数</param>
    Public Overrides Sub StandardDrawShape(ByVal shape As SdoShape, ByVal d As SdoShapeDrawArgs)

        ' --- 線無しの場合、処理を終える ---
        If shape.LineDraw = False Then
            ' Returning here also skips both end tips, and it happens before a pen is created, so
            ' there is nothing to dispose.
            Return
        End If

        ' --- 変数宣言 ---
        Dim localD As SdoDevice = d.Device
        ' The pen is built from both tip style infos and is disposed at the end of this method.
        Dim drawPens As SdoDrawPen = shape.CreateDrawPen(d, shape.LineStartTipPointStyleInfo, shape.LineEndTipPointStyleInfo)
        Dim points As SdoPointCollection = shape.WorkDatas
        ' WorkDatas must hold at least two points, index 0 as the start and index 1 as the end.
        ' They are converted to device pixels because the cap shortening below is measured in
        ' device units.
        Dim sPoint As Drawing.Point = localD.GetDevicePoint(points.Item(0))
        Dim ePoint As Drawing.Point = localD.GetDevicePoint(points.Item(1))

        '
        ' 先頭、終端の調整
        '
        If shape.LineStartTipPointStyleInfo IsNot Nothing AndAlso shape.LineStartTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
            If shape.LineStartTipPointStyleInfo.LineTipPointStyle.AdjustableArrowCapUse = True Then

                ' The cap length y is the tip shape's range height times ScaleHeight. scaleH
                ' compares the tip's shorter side with the line width; below the minimum scale, y
                ' is enlarged. Example: range 10x4, ScaleHeight 1, LineWidth 2, LineWidthMinScale
                ' 3 gives y=4, baseX=4 and scaleH=2<3, so scaleH becomes 2*3/4=1.5 and y becomes
                ' 6.
                Dim shapeRangeRect As SdoRectRegion = shape.LineStartTipPointStyleInfo.LineTipPointStyle.ShapeList.GetRangeRect
                Dim y As Double = shapeRangeRect.Height * shape.LineStartTipPointStyleInfo.ScaleHeight
                Dim baseX As Double = Math.Min(shapeRangeRect.Width, shapeRangeRect.Height)
                Dim scaleH As Double = baseX / shape.LineWidth
                If scaleH < shape.LineStartTipPointStyleInfo.LineTipPointStyle.LineWidthMinScale Then
                    scaleH = shape.LineWidth * shape.LineStartTipPointStyleInfo.LineTipPointStyle.LineWidthMinScale / baseX
                    y *= scaleH
                End If

                ' For a positive device length, the shortening is one pixel less than the cap
                ' length, so the line still runs one pixel into the tip shape.
                Dim yd As Double = localD.GetDeviceHeight(y)
                If yd > 0 Then
                    yd -= 1
                End If
                ' The start is moved only when the segment is longer than the cap. A shorter
                ' segment keeps its endpoint, so the line cannot be pulled past the other end.
                If SdoTools.GetPointDistance(New SdoPoint(sPoint), New SdoPoint(ePoint)) > yd Then

                    ' 始点座標を近づける
                    Dim extendPoint As SdoPoint = SdoTools.GetLineExtend(New SdoPoint(ePoint), New SdoPoint(sPoint), -yd)
                    ' CInt rounds the shortened position to the nearest device pixel.
                    sPoint = New Drawing.Point(CInt(extendPoint.X), CInt(extendPoint.Y))
                End If
            End If

            ' 先頭の先端描画
            shape.LineStartTipPointStyleInfo.Draw(d, drawPens.Pen, shape.LineWidth, points.Item(0), points.Item(1))
        End If
        If shape.LineEndTipPointStyleInfo IsNot Nothing AndAlso shape.LineEndTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
            If shape.LineEndTipPointStyleInfo.LineTipPointStyle.AdjustableArrowCapUse = True Then

                Dim shapeRangeRect As SdoRectRegion = shape.LineEndTipPointStyleInfo.LineTipPointStyle.ShapeList.GetRangeRect
                Dim y As Double = shapeRangeRect.Height * shape.LineEndTipPointStyleInfo.ScaleHeight
                Dim baseX As Double = Math.Min(shapeRangeRect.Width, shapeRangeRect.Height)
                Dim scaleH As Double = baseX / shape.LineWidth
                If scaleH < shape.LineEndTipPointStyleInfo.LineTipPointStyle.LineWidthMinScale Then
                    scaleH = shape.LineWidth * shape.LineEndTipPointStyleInfo.LineTipPointStyle.LineWidthMinScale / baseX
                    y *= scaleH
                End If

                Dim yd As Double = localD.GetDeviceHeight(y)
                If yd > 0 Then
                    yd -= 1
                End If
                ' The distance is measured after any start-cap shortening, so the end cap only
                ' shortens what the start cap left over.
                If SdoTools.GetPointDistance(New SdoPoint(sPoint), New SdoPoint(ePoint)) > yd Then

                    ' 終端座標を近づける
                    Dim extendPoint As SdoPoint = SdoTools.GetLineExtend(New SdoPoint(sPoint), New SdoPoint(ePoint), -yd)
                    ePoint = New Drawing.Point(CInt(extendPoint.X), CInt(extendPoint.Y))
                End If
            End If

            ' 終端の先端描画
            shape.LineEndTipPointStyleInfo.Draw(d, drawPens.Pen, shape.LineWidth, points.Item(1), points.Item(0))
        End If

        ' 通常描画
        Dim lineDrawFlag As Boolean = False
        ' With a pen of 3 or more and edge drawing requested, the pen is narrowed to width 0. The
        ' outline of the thick line is then drawn from the world points, so the cap-shortened
        ' sPoint and ePoint are not used in this mode.
        If drawPens.Pen.Width >= 3.0 AndAlso d.LineWidthEdgeDraw Then

            ' --- 高品質描画処理 ---
            drawPens.Pen.Width = 0.0F
            lineDrawFlag = True
        End If

        If lineDrawFlag = True Then
            localD.DrawLines(drawPens.Pen, SdoTools.GetRegionOfLine(points.Item(0), points.Item(1), shape.LineWidth, shape.CircleDivMinCount, shape.CircleDivMaxLineLength))
        Else
            localD.DrawLineDevice(drawPens.Pen, sPoint, ePoint)
        End If

        points = Nothing
        ' Disposes the pen that CreateDrawPen created above.
        drawPens.Dispose()

    End Sub

    ''' <summary>
    ''' 移動状態の作図図形を描画します。
    ''' </summary>
    ''' <param name="d">描画引数</param>
    ''' <param name="offsetX">移動先（デバイス位置）までのデバイスオフセット値</param>
    ''' <param name="offsetY">移動先（デバイス位置）までのデバイスオフセット値</param>
    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)

        ' The offsets are added to both work points to build new SdoPoint values, so WorkDatas
        ' itself is not changed by the preview.
        Dim localLinePoint As SdoPointCollection = WorkDatas
        Dim p1 As New SdoPoint(localLinePoint.Item(0).X + offsetX, localLinePoint.Item(0).Y + offsetY)
        Dim p2 As New SdoPoint(localLinePoint.Item(1).X + offsetX, localLinePoint.Item(1).Y + offsetY)
        d.Device.DrawLine(d.DrawPen, p1, p2)

        localLinePoint = Nothing

    End Sub

    ''' <summary>
    ''' 図形編集ハンドル移動状態の作図図形を描画します。
    ''' </summary>
    ''' <param name="editHandle">移動する編集ハンドル</param>
    ''' <param name="d">描画引数</param>
    ''' <param name="offsetX">移動先（デバイス位置）までのデバイスオフセット値</param>
    ''' <param name="offsetY">移動先（デバイス位置）までのデバイスオフセット値</param>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)

        ' The move handle previews the whole shape. For any other handle, 始点 moves point 0 and
        ' every remaining handle type is treated as moving point 1, with the other end left fixed.
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then

            ' 形状移動の場合
            DrawMoving(d, offsetX, offsetY)
        Else
            Select Case editHandle.HandleType
                Case SdoShapeEditHandleTypes.始点
                    Dim handleMovedPoint As SdoPoint = New SdoPoint(Me.WorkDatas.Item(0).X + offsetX, Me.WorkDatas.Item(0).Y + offsetY)
                    d.Device.DrawLine(d.DrawPen, handleMovedPoint, Me.WorkDatas.Item(1))

                Case Else
                    Dim handleMovedPoint As SdoPoint = New SdoPoint(Me.WorkDatas.Item(1).X + offsetX, Me.WorkDatas.Item(1).Y + offsetY)
                    d.Device.DrawLine(d.DrawPen, Me.WorkDatas.Item(0), handleMovedPoint)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' 頂点座標位置を指定座標に移動します。
    ''' </summary>
    ''' <param name="vertexeIndex">移動する頂点座標配列インデックス</param>
    ''' <param name="newPoint">移動先座標</param>
    Public Overrides Sub MoveVertexePoint(ByVal vertexeIndex As Integer, ByVal newPoint As SdoPoint)

        ' Delegates to the shared overload, applied to this shape's own Vertexes.
        MoveVertexePoint(Vertexes, vertexeIndex, newPoint)
    End Sub


    ''' <summary>
    ''' 頂点座標位置を指定座標に移動します。
    ''' </summary>
    ''' <param name="vertexes"></param>
    ''' <param name="vertexeIndex">移動する頂点座標配列インデックス</param>
    ''' <param name="newPoint">移動先座標</param>
    Public Overloads Shared Sub MoveVertexePoint(ByVal vertexes As SdoPointCollection, ByVal vertexeIndex As Integer, ByVal newPoint As SdoPoint)

        ' An index outside the collection is ignored without error. An unchanged point causes no
        ' write. The slot receives a new SdoPoint built from newPoint, not newPoint itself.
        If (vertexeIndex >= 0 AndAlso vertexeIndex < vertexes.Count AndAlso vertexes.Item(vertexeIndex).Identical(newPoint) = False) Then
            vertexes.Item(vertexeIndex) = New SdoPoint(newPoint)
        End If

    End Sub

    ''' <summary>
    ''' ワークデータ更新前処理
    ''' </summary>
    Protected Overrides Sub RefreshBefore()

        ' Example: vertices (0,0) and (10,4) give the pin (5,2). A custom pin is left as it is.
        If _pinType <> SdoShapePinTypes.Custom Then
            _pin.X = (Me.Vertexes.Item(0).X + Me.Vertexes.Item(1).X) / 2.0
            _pin.Y = (Me.Vertexes.Item(0).Y + Me.Vertexes.Item(1).Y) / 2.0
        End If
        WorkDatas.Import(Vertexes)

    End Sub

    ''' <summary>
    ''' 図形描画範囲取得処理
    ''' </summary>
    Protected Overrides Function GetViewRectRegion() As SdoRectRegion

        ' Starts from GetRectRegion(True). The tip shapes can only enlarge this region.
        Dim shapeDrawRRegion As SdoRectRegion = GetRectRegion(True)

        If Me.LineDraw Then

            ' --- 線描画ありの場合 ---
            Dim linePoints As SdoPointCollection = Me.WorkDatas

            ' --- 始点先端を含める ---
            If Me.LineStartTipPointStyleInfo IsNot Nothing AndAlso Me.LineStartTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                With Me.LineStartTipPointStyleInfo.LineTipPointStyle
                    ' Each tip shape is deep-cloned before SetDrawShape transforms it, so the
                    ' style's own ShapeList stays untransformed. The end tip below passes the
                    ' points in reverse order, matching StandardDrawShape.
                    For Each s As SdoShape In .ShapeList

                        ' クローン
                        Dim dst As SdoShape = s.DeepClone

                        ' 描画用に変換
                        Me.LineStartTipPointStyleInfo.SetDrawShape(dst, Me.LineWidth, linePoints.Item(0), linePoints.Item(1))

                        ' 最大領域を取得する
                        shapeDrawRRegion.AddMaxMin(dst.ViewRectRegion)
                    Next
                End With
            End If

            ' --- 終点先端を含める ---
            If Me.LineEndTipPointStyleInfo IsNot Nothing AndAlso Me.LineEndTipPointStyleInfo.LineTipPointStyle IsNot Nothing Then
                With Me.LineEndTipPointStyleInfo.LineTipPointStyle
                    For Each s As SdoShape In .ShapeList

                        ' クローン
                        Dim dst As SdoShape = s.DeepClone

                        ' 描画用に変換
                        Me.LineEndTipPointStyleInfo.SetDrawShape(dst, Me.LineWidth, linePoints.Item(1), linePoints.Item(0))

                        ' 最大領域を取得する
                        shapeDrawRRegion.AddMaxMin(dst.ViewRectRegion)
                    Next
                End With
            End If

            linePoints = Nothing
        End If

        ' With LineDraw off, the result is the plain shape region, without tip extents.
        Return shapeDrawRRegion

    End Function

End Class
