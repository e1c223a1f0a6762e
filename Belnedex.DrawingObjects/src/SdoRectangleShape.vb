' Draws and edits an axis-aligned rectangle that may be rotated by Angle about its pin.
' RefreshBefore fills WorkDatas with four corners, starting at the left-bottom point and going
' around so that items 0 and 2 are opposite corners. StandardDrawShape relies on this order for
' the unrotated fill and outline. It fills, hatches, then outlines, and uses a fill region for
' rotated shapes. Move and handle previews are delegated to the shared rectangle-type helpers.
' GetAspectLockedCornerPoint projects a dragged corner onto the rectangle's diagonal ratio.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' 長方形シェイプクラス
''' </summary>
<Serializable()> _
Public Class SdoRectangleShape
    Inherits SdoShape

    ''' <summary>
    ''' 長方形クラス新規作成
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
            Return SdoShapeTypes.長方形
        End Get
    End Property

    ''' <summary>
    ''' 形状次元
    ''' </summary>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元2
        End Get
    End Property

    ''' <summary>
    ''' 図形描画処理
    ''' </summary>
    ''' <param name="shape">描画図形</param>
    ''' <param name="d">描画引数</param>
    Public Overrides Sub StandardDrawShape(ByVal shape As SdoShape, ByVal d As SdoShapeDrawArgs)

        Dim localD As SdoDevice = d.Device
        With shape
            ' --- 図形領域作成 ---
            Dim area As Region = Nothing

            ' Filling needs both the draw arguments and the shape to allow it. The brush may still
            ' come back Nothing, in which case the fill is skipped.
            If d.FillDraw = True AndAlso shape.FillDraw = True Then

                ' 塗り描画有無の場合

                ' --- 描画ブラシ作成 ---
                Dim drawBrush As Brush = shape.CreateFillBrush(d)
                If drawBrush IsNot Nothing Then

                    ' An unrotated rectangle is filled directly between opposite corners 0 and 2.
                    ' A rotated one needs a region.
                    If .Angle = 0.0 Then
                        With .WorkDatas
                            localD.FillRectangle(drawBrush, .Item(0), .Item(2))
                        End With
                    Else

                        ' The region made for the fill is kept in area so hatching can reuse it.
                        ' It is then disposed once, below.
                        area = .CreateFillRegion(localD)
                        If area IsNot Nothing Then
                            localD.Graph.FillRegion(drawBrush, area)
                        End If
                    End If

                    drawBrush.Dispose()
                End If
            End If

            ' --- ハッチング領域描画 ---
            If shape.Hatching.CanHatching = True Then

                '--- ハッチング領域描画 ---
                If area Is Nothing Then
                    ' A region is created for hatching only if the fill step did not already make
                    ' one.
                    area = .CreateFillRegion(localD)
                End If
                If area IsNot Nothing Then
                    shape.Hatching.Draw(shape, area, d)
                End If
            End If

            If area IsNot Nothing Then
                area.Dispose()
            End If

            If .LineDraw = True Then

                Dim drawPens As SdoDrawPen = .CreateDrawPen(d)

                If .Angle = 0.0 Then

                    With .WorkDatas
                        ' For thick pens, the compound array keeps two bands, each one pixel of
                        ' the width, at the pen edges. Example: width 4 gives sPoint 0.25 and
                        ' bands {0,0.25} and {0.75,1}, so only the outer and inner edges are
                        ' painted.
                        If drawPens.Pen.Width >= 3.0 AndAlso d.LineWidthEdgeDraw Then

                            ' --- 高品質描画処理 ---
                            Dim sPoint As Single = 1.0F / drawPens.Pen.Width
                            drawPens.Pen.CompoundArray = {0.0F, sPoint, 1.0F - sPoint, 1.0F}
                        End If

                        localD.DrawRectangle(drawPens.Pen, .Item(0), .Item(2))
                    End With

                Else

                    ' --- 回転描画 ---
                    If drawPens.Pen.Width >= 3.0 AndAlso d.LineWidthEdgeDraw Then

                        ' --- 高品質描画処理 ---
                        drawPens.Pen.Width = 0.0
                        Dim adjS As Double = .LineWidth / 2.0F
                        Dim adjPoints As SdoPointCollection = New SdoPointCollection
                        Dim leftBottom As SdoPoint = .GetLeftBottomPoint()
                        Dim p1 As SdoPoint = Nothing
                        Dim p2 As SdoPoint = Nothing

                        ' 外側描画
                        p1 = leftBottom
                        p2 = leftBottom
                        p1.Offset(-adjS, -adjS)
                        p2.Offset(shape.Width + adjS, shape.Height + adjS)
                        p1.Optimize(p2)
                        adjPoints.Clear()
                        adjPoints.Add(p1.X, p1.Y)
                        adjPoints.Add(p2.X, p1.Y)
                        adjPoints.Add(p2.X, p2.Y)
                        adjPoints.Add(p1.X, p2.Y)
                        adjPoints.Add(p1.X, p1.Y)

                        adjPoints.Rotation(shape.Pin, shape.AngleRadians)
                        localD.DrawLines(drawPens.Pen, adjPoints)

                        ' 内側描画
                        p1 = leftBottom
                        p2 = leftBottom
                        p1.Offset(adjS, adjS)
                        p2.Offset(shape.Width - adjS, shape.Height - adjS)
                        p1.Optimize(p2)
                        adjPoints.Clear()
                        adjPoints.Add(p1.X, p1.Y)
                        adjPoints.Add(p2.X, p1.Y)
                        adjPoints.Add(p2.X, p2.Y)
                        adjPoints.Add(p1.X, p2.Y)
                        adjPoints.Add(p1.X, p1.Y)

                        adjPoints.Rotation(shape.Pin, shape.AngleRadians)
                        localD.DrawLines(drawPens.Pen, adjPoints)
                    Else

                        ' 通常描画
                        Dim adjPoints As SdoPointCollection = New SdoPointCollection(.WorkDatas)
                        ' Appending the first corner again closes the outline when it is drawn as
                        ' a polyline.
                        adjPoints.Add(.WorkDatas.Item(0))

                        localD.DrawLines(drawPens.Pen, adjPoints)
                    End If
                End If
                drawPens.Dispose()
            End If
        End With

    End Sub


    ''' <summary>
    ''' 移動状態の作図図形を描画します。
    ''' </summary>
    ''' <param name="d">描画引数</param>
    ''' <param name="offsetX">移動先（デバイス位置）までのデバイスオフセット値</param>
    ''' <param name="offsetY">移動先（デバイス位置）までのデバイスオフセット値</param>
    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        DrawMovingRectType(d, offsetX, offsetY)
    End Sub

    ''' <summary>
    ''' 図形編集ハンドル移動状態の作図図形を描画します。
    ''' </summary>
    ''' <param name="editHandle">移動する編集ハンドル</param>
    ''' <param name="d">描画引数</param>
    ''' <param name="offsetX">移動先（デバイス位置）までのデバイスオフセット値</param>
    ''' <param name="offsetY">移動先（デバイス位置）までのデバイスオフセット値</param>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        DrawEditHandleMovingOfRectType(d, editHandle, offsetX, offsetY)
    End Sub

    ''' <summary>
    ''' アスペクト比固定ありの場合の座標を取得します。
    ''' </summary>
    ''' <param name="rectWidth">長方形の幅</param>
    ''' <param name="rectHeight">長方形の高さ</param>
    ''' <param name="oppositePoint">長方形の開始座標</param>
    ''' <param name="handleMovedPoint">（アスペクト比を変更してない）移動後座標</param>
    ''' <returns></returns>
    Public Shared Function GetAspectLockedCornerPoint(ByVal rectWidth As Double, ByVal rectHeight As Double, ByRef oppositePoint As SdoPoint, ByRef handleMovedPoint As SdoPoint) As SdoPoint

        ' This aligns the dragged corner with the rectangle's width-to-height ratio. diagonalSign
        ' is +1 or -1 depending on the diagonal the drag lies on, and 0 when the drag is level
        ' with the opposite point on either axis. rpy is the aligned Y at the dragged X, and rpx
        ' the aligned X at the dragged Y. Example: width 4, height 2, opposite (0,0), drag (6,1)
        ' gives rpy=3 and rpx=2. Since 6>=2, Y is replaced, giving (6,3), which keeps the 2:1
        ' ratio.
        Dim rPoint As SdoPoint = New SdoPoint(handleMovedPoint)

        Dim diagonalSign As Integer = Math.Sign(handleMovedPoint.X - oppositePoint.X) * Math.Sign(handleMovedPoint.Y - oppositePoint.Y)

        ' 点y座標
        Dim rpy As Double = handleMovedPoint.Y
        ' A zero width or height skips that projection, leaving the dragged coordinate unchanged.
        If rectWidth <> 0.0 Then
            Dim sub1 As Double = ((handleMovedPoint.X - oppositePoint.X) * rectHeight / rectWidth)
            rpy = oppositePoint.Y + (sub1 * diagonalSign)
        End If

        ' 点x座標
        Dim rpx As Double = handleMovedPoint.X
        If rectHeight <> 0.0 Then
            Dim sub1 As Double = ((handleMovedPoint.Y - oppositePoint.Y) * rectWidth / rectHeight)
            rpx = oppositePoint.X + (sub1 * diagonalSign)
        End If

        ' The axis whose projection is at least as far out as the drag is kept, so the corner
        ' grows rather than shrinks to meet the ratio.
        If Math.Abs(handleMovedPoint.X - oppositePoint.X) >= Math.Abs(rpx - oppositePoint.X) Then
            rPoint.Y = rpy
        Else
            rPoint.X = rpx
        End If

        Return rPoint

    End Function

    ''' <summary>
    ''' ワークデータ更新前処理
    ''' </summary>
    Protected Overrides Sub RefreshBefore()

        ' 開始点と終了点
        Dim sPoint As SdoPoint = GetLeftBottomPoint()
        ' The opposite corner is the start point plus Width and Height. The points are put in
        ' order before the corners are built.
        Dim ePoint As SdoPoint = New SdoPoint(sPoint.X + Width, sPoint.Y + Height)
        sPoint.Optimize(ePoint)

        ' 長方形の4座標を作成
        WorkDatas.Clear()
        ' Corner order: start, (end X, start Y), end, (start X, end Y). Items 0 and 2 are
        ' diagonal, as StandardDrawShape expects.
        WorkDatas.Add(sPoint.X, sPoint.Y)
        WorkDatas.Add(ePoint.X, sPoint.Y)
        WorkDatas.Add(ePoint.X, ePoint.Y)
        WorkDatas.Add(sPoint.X, ePoint.Y)

    End Sub

    ''' <summary>
    ''' 編集ハンドル移動値クラス
    ''' </summary>
    Public Class EditHandleMovedValues

        ''' <summary>
        ''' 反対側に位置する座標
        ''' </summary>
        Public FixedPoint As SdoPoint

        ''' <summary>
        ''' 幅
        ''' </summary>
        ''' <remarks></remarks>
        Public Width As Double

        ''' <summary>
        ''' 高さ
        ''' </summary>
        ''' <remarks></remarks>
        Public Height As Double

        ''' <summary>
        ''' 基準点
        ''' </summary>
        Public Pin As SdoPoint

        ''' <summary>
        ''' 4座標
        ''' </summary>
        Public Points As SdoPointCollection

        ''' <summary>
        ''' クラス新規作成
        ''' </summary>
        Public Sub New()

            ' Every reference field starts as a new empty object and the size starts at zero, so a
            ' fresh instance has no Nothing members.
            FixedPoint = New SdoPoint
            Me.Width = 0.0
            Me.Height = 0.0
            Pin = New SdoPoint()
            Points = New SdoPointCollection()
        End Sub

    End Class

End Class
