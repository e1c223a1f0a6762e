' Draws and edits a closed circle defined only by Center and Radius. StandardDrawShape paints the
' fill, hatching and outline of the shape it is given. DrawSelection, DrawMovingMe and
' DrawEditHandleMoving draw their previews straight from Center and Radius. RefreshBefore stores a
' polygon approximation in WorkDatas and keeps the pin at Center unless the pin type is Custom.
Imports System.Drawing.Drawing2D

''' <summary>
''' 円図形クラス
''' </summary>
''' <remarks></remarks>
<Serializable()> Public Class SdoCircleShape
    Inherits SdoShape

#Region " 初期化 "

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="ownerCollection">所有者のコレクション</param>
    ''' <param name="key">図形キー</param>
    ''' <param name="layerKey">Layerのキー</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal ownerCollection As SdoShapeCollection, _
                   ByVal key As Integer, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)

        '閉じている
        Me.Closed = True
    End Sub

#End Region

#Region " プロパティ等 "

    ''' <summary>図形種類を表す</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return Belnedex.DrawingObjects.SdoShapeTypes.円
        End Get
    End Property

    ''' <summary>
    ''' 図形の次元
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元1
        End Get
    End Property

#End Region

#Region " 描画等 "

    ''' <summary>
    ''' 個別の描画処理
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub StandardDrawShape(ByVal shape As SdoShape, ByVal d As SdoShapeDrawArgs)
        ' Every value is read from the shape argument (mine) rather than from Me.
        Dim device As SdoDevice = d.Device
        Dim mine As SdoShape = shape

        'フィルの描画
        If (d.FillDraw = True AndAlso mine.FillDraw = True) Then
            ' Fill needs both the draw settings and the shape to allow it. A Nothing brush skips
            ' the fill; otherwise the brush is disposed right after use.
            Dim brushFill As Brush = mine.CreateFillBrush(d)
            If (brushFill IsNot Nothing) Then
                device.FillCircle(brushFill, mine.Center, mine.Radius)
                brushFill.Dispose()
            End If
        End If

        'ハッチング描画
        If (mine.Hatching.CanHatching() = True) Then
            ' The hatching clip region is an ellipse inscribed in the shape's RectRegion, in
            ' device coordinates. The path can be disposed once the Region has been built from it.
            Dim path As New GraphicsPath()
            path.AddEllipse(device.GetDeviceRectangle(mine.RectRegion.X1, mine.RectRegion.Y1, mine.RectRegion.X2, mine.RectRegion.Y2))
            Dim region As Region = New Region(path)
            path.Dispose()

            If (region IsNot Nothing) Then
                mine.Hatching.Draw(shape, region, d)
                region.Dispose()
            End If
        End If

        'ラインの描画
        If (mine.LineDraw = True) Then
            Dim dLine As SdoDrawPen = mine.CreateDrawPen(d)

            ' For pens 3 units or wider with LineWidthEdgeDraw on, the compound array draws only
            ' the two edge bands, each 1/width of the pen, about one unit. Example: width 4 gives
            ' div 0.25 and {0, 0.25, 0.75, 1}, leaving the middle half hollow.
            If (dLine.Pen.Width >= 3 AndAlso d.LineWidthEdgeDraw = True) Then
                Dim div As Single = 1.0F / dLine.Pen.Width
                dLine.Pen.CompoundArray = New Single() {0, div, 1 - div, 1}
            End If

            device.DrawCircle(dLine.Pen, mine.Center, mine.Radius)
            dLine.Dispose()
        End If

        mine = Nothing
    End Sub

    ''' <summary>
    ''' 選択時の描画
    ''' </summary>
    ''' <param name="d">描画に必要な情報</param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawSelection(ByVal d As SdoShapeSelectionDrawArgs)
        ' The base pen is drawn first and the selection pen on top of it, both on the same circle.
        d.Device.DrawCircle(d.DrawPenOfBase, Me.Center, Me.Radius)
        d.Device.DrawCircle(d.DrawPen, Me.Center, Me.Radius)
    End Sub

    ''' <summary>
    ''' 移動による描画
    ''' </summary>
    ''' <param name="d">描画デバイス等</param>
    ''' <param name="offsetX">移動距離(X)</param>
    ''' <param name="offsetY">移動距離(Y)</param>
    ''' <remarks></remarks>
    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)
        ' The preview is the same circle translated by the drag offset.
        d.Device.DrawCircle(d.DrawPen, Me.Center.X + offsetX, Me.Center.Y + offsetY, Me.Radius)
    End Sub

    ''' <summary>
    ''' 編集ハンドルの移動による描画(移動中)
    ''' </summary>
    ''' <param name="d">描画対象のデバイス等</param>
    ''' <param name="editHandle">編集中の編集ハンドル</param>
    ''' <param name="offsetX">移動距離(X)</param>
    ''' <param name="offsetY">移動距離(Y)</param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        ' The 移動 handle previews a whole-shape move; any other handle previews a resized circle
        ' plus a radius line from Center.
        If (editHandle.HandleType = SdoShapeEditHandleTypes.移動) Then
            Me.DrawMoving(d, offsetX, offsetY)
        Else
            Dim device As SdoDevice = d.Device

            If (Me._editHandles.Count = 0) Then

                ' With no handles built, the offset itself is taken as the radius vector from
                ' Center. Example: offset (3, 4) gives radius 5.
                device.DrawCircle(d.DrawPen, Me.Center, Math.Sqrt(offsetX ^ 2 + offsetY ^ 2))
                device.DrawLine(d.DrawPen, Me.Center.X, Me.Center.Y, Me.Center.X + offsetX, Me.Center.Y + offsetY)
            Else
                ' Otherwise the first handle with the dragged handle's type is found and its point
                ' is moved by the offset; the new radius is its distance from Center. Example:
                ' Center (0,0), handle (10,0) and offset (0,5) give radius √125 ≈ 11.18.
                For i As Integer = 0 To Me._editHandles.Count - 1
                    If (Me._editHandles(i).HandleType = editHandle.HandleType) Then

                        Dim rad As Double = Math.Sqrt((Me._editHandles(i).Point.X + offsetX - Me.Center.X) ^ 2 + (Me._editHandles(i).Point.Y + offsetY - Me.Center.Y) ^ 2)
                        device.DrawCircle(d.DrawPen, Me.Center, rad)
                        device.DrawLine(d.DrawPen, Me.Center.X, Me.Center.Y, Me._editHandles(i).Point.X + offsetX, Me._editHandles(i).Point.Y + offsetY)

                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

#End Region

#Region " 図形の変形等 "

    ''' <summary>
    ''' リフレッシュ処理(前処理)
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RefreshBefore()
        If (Me._pinType <> SdoShapePinTypes.Custom) Then
            Me._pin = Me.Center
        End If

        ' The circle is stored as points generated from Center and Radius, subdivided according to
        ' CircleDivMinCount and CircleDivMaxLineLength.
        Me.WorkDatas.Import(SdoTools.CreateCirclePoints(Me.Center, Me.Radius, Me.CircleDivMinCount, Me.CircleDivMaxLineLength))
    End Sub

#End Region

End Class
