' Draws, hit-previews and rescales an ellipse defined by its left-bottom point, Width, Height and
' Angle. With Angle 0 the device's own ellipse calls are given the two opposite corners of the
' bounding box. Otherwise every drawing path uses WorkDatas: RefreshBefore fills it with ellipse
' points from SdoTools.CreateEllipsePoints, and each draw closes it by appending its first point.
' StandardDrawShape fills, hatches and outlines in that order, and one Region is shared between
' the fill and hatch steps. ChangeScale rescales the pin, the size and the function points but
' leaves WorkDatas for a later refresh.
Option Strict On
Option Explicit On
Option Infer Off

Imports System
Imports System.Drawing

''' <summary>
''' 楕円形(円形)シェイプクラスです。
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class SdoEllipseShape
    Inherits SdoShape

    ''' <summary>
    ''' SdoEllipseShapeオブジェクトを初期化します。
    ''' </summary>
    ''' <param name="ownerCollection">所有元のシェイプコレクション</param>
    ''' <param name="key">シェイプキー</param>
    ''' <param name="layerKey">レイヤーキー</param>
    ''' <remarks></remarks>
    Public Sub New(ownerCollection As SdoShapeCollection, _
                   key As Integer, layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub


    Public Overrides ReadOnly Property ShapeType As SdoShapeTypes
        Get
            Return SdoShapeTypes.楕円
        End Get
    End Property

    Public Overrides ReadOnly Property ShapeDimension As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元2
        End Get
    End Property

    ''' <summary>
    ''' シェイプを作画します。
    ''' </summary>
    ''' <param name="shape">対象のシェイプ</param>
    ''' <param name="d">シェイプ作画への入力値</param>
    ''' <remarks></remarks>
    Public Overrides Sub StandardDrawShape(shape As SdoShape, d As SdoShapeDrawArgs)
        Dim device As SdoDevice = d.Device

        With shape
            ' Every unrotated call below passes wp and the opposite corner wp + (Width, Height),
            ' so the device receives two corners, not a width and height.
            Dim wp As SdoPoint = .GetLeftBottomPoint()
            ' One region serves both filling and hatching. It is created in the rotated fill
            ' branch or the hatch branch, and it is disposed only once, after hatching.
            Dim shapeRegion As System.Drawing.Region = Nothing

            ' Filling needs both the draw arguments and the shape to allow it. If CreateFillBrush
            ' returns Nothing, the fill is skipped.
            If d.FillDraw AndAlso .FillDraw Then
                Dim br As System.Drawing.Brush = .CreateFillBrush(d)
                If br IsNot Nothing Then
                    ' The unrotated case fills the bounding box directly and leaves shapeRegion
                    ' unset. The rotated case fills the region built by CreateFillRegion.
                    If .Angle = 0 Then
                        device.FillEllipse(br, wp.X, wp.Y, _
                            wp.X + .Width, wp.Y + .Height)
                    Else
                        'シェイプ領域
                        shapeRegion = .CreateFillRegion(device)
                        If shapeRegion IsNot Nothing Then
                            device.Graph.FillRegion(br, shapeRegion)
                        End If
                    End If

                    br.Dispose()
                End If
            End If

            If (.Hatching.CanHatching()) Then
                If .Angle = 0 Then
                    ' The unrotated fill never builds a region, so hatching builds its own from an
                    ' ellipse path over the device rectangle of the same corners.
                    Dim gp As New System.Drawing.Drawing2D.GraphicsPath
                    gp.AddEllipse(device.GetDeviceRectangle(wp.X, wp.Y, _
                        wp.X + .Width, wp.Y + .Height))

                    shapeRegion = New System.Drawing.Region(gp)
                    gp.Dispose()
                Else
                    ' This reuses the region made while filling. A new one is built only when
                    ' filling was skipped or produced none.
                    If shapeRegion Is Nothing Then
                        'シェイプ領域
                        shapeRegion = .CreateFillRegion(device)
                    End If
                End If

                If shapeRegion IsNot Nothing Then
                    'ハッチング作画
                    .Hatching.Draw(shape, shapeRegion, d)
                End If
            End If

            ' Disposal comes after hatching because the hatch step may still be using the region
            ' from the fill step.
            If shapeRegion IsNot Nothing Then
                shapeRegion.Dispose()
            End If

            If .LineDraw Then
                Dim pen As SdoDrawPen = .CreateDrawPen(d)

                If .Angle = 0 Then
                    ' In edge mode a compound array keeps only the two outer bands, each one pixel
                    ' of the pen's width. For example, width 4 gives c1 = 0.25 and the array {0,
                    ' 0.25, 0.75, 1}, so the middle half of the stroke stays empty.
                    If pen.Pen.Width >= 3 AndAlso d.LineWidthEdgeDraw Then
                        '線幅エッジ作画のとき、

                        Dim c1 As Single = 1.0! / pen.Pen.Width
                        pen.Pen.CompoundArray = _
                            New Single() {0.0!, c1, 1.0! - c1, 1.0!}
                    End If
                    device.DrawEllipse(pen.Pen, _
                        wp.X, wp.Y, wp.X + .Width, wp.Y + .Height)
                Else
                    ' When rotated, a thick edged line is drawn as the outline of the line's area:
                    ' GetRegionOfLines widens WorkDatas by LineWidth, and the pen is cut to width
                    ' 0.
                    If pen.Pen.Width >= 3 AndAlso d.LineWidthEdgeDraw Then
                        '線幅エッジ作画のとき、

                        pen.Pen.Width = 0.0!

                        '３ドット以上の時、線をポリゴンとして作画
                        Dim region As SdoRegion = SdoTools.GetRegionOfLines(.WorkDatas, _
                            True, .LineWidth, .CircleDivMinCount, .CircleDivMaxLineLength)
                        device.DrawPolygon(pen.Pen, region)
                    Else
                        ' Appending the first point closes the ring for DrawLines. This relies on
                        ' WorkDatas holding at least one point.
                        Dim ps As New SdoPointCollection(.WorkDatas)
                        ps.Add(.WorkDatas.Item(0))
                        device.DrawLines(pen.Pen, ps)
                    End If
                End If

                pen.Dispose()
            End If
        End With
    End Sub

    ''' <summary>
    ''' シェイプの選択状態を作画します。
    ''' </summary>
    ''' <param name="d">シェイプ選択状態作画への入力値</param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawSelection(d As SdoShapeSelectionDrawArgs)
        Dim device As SdoDevice = d.Device
        Dim wp As SdoPoint

        ' The base pen is drawn first and the selection pen over the same geometry, so the
        ' selection shows on any background.
        If _angle = 0 Then
            wp = GetLeftBottomPoint()
            device.DrawEllipse(d.DrawPenOfBase, wp.X, wp.Y, wp.X + Width, wp.Y + Height)
            device.DrawEllipse(d.DrawPen, wp.X, wp.Y, wp.X + Width, wp.Y + Height)
        Else
            Dim ps As New SdoPointCollection(WorkDatas)
            ps.Add(WorkDatas.Item(0))

            device.DrawLines(d.DrawPenOfBase, ps)
            device.DrawLines(d.DrawPen, ps)
        End If
    End Sub

    ''' <summary>
    ''' シェイプ単体をオフセット指定で移動中に作画します。
    ''' </summary>
    ''' <param name="d">マウス操作時の作画への入力値</param>
    ''' <param name="offsetX">X座標のオフセット量</param>
    ''' <param name="offsetY">Y座標のオフセット量</param>
    ''' <remarks></remarks>
    Protected Overrides Sub DrawMovingMe(d As SdoMouseActionDrawArgs, _
             offsetX As Double, offsetY As Double)

        Dim device As SdoDevice = d.Device
        Dim wp As SdoPoint

        ' The drag preview shifts both corners, or every ring point, by the offset. It draws only
        ' the outline, with no fill.
        If _angle = 0 Then
            wp = GetLeftBottomPoint()
            device.DrawEllipse(d.DrawPen, wp.X + offsetX, wp.Y + offsetY, _
                wp.X + Width + offsetX, wp.Y + Height + offsetY)
        Else
            Dim ps As New SdoPointCollection(WorkDatas)
            ps.Add(WorkDatas.Item(0))
            ps.Offset(offsetX, offsetY)

            device.DrawLines(d.DrawPen, ps)
        End If
    End Sub

    ''' <summary>
    ''' 編集ハンドルの移動中に変形したシェイプを作画します。
    ''' </summary>
    ''' <param name="d">マウス操作時の作画への入力値</param>
    ''' <param name="editHandle">変形中の編集ハンドルの上に
    ''' マウスカーソルがある編集ハンドル</param>
    ''' <param name="offsetX">X座標のオフセット量</param>
    ''' <param name="offsetY">Y座標のオフセット量</param>
    ''' <remarks></remarks>
    Public Overrides Sub DrawEditHandleMoving(d As SdoMouseActionDrawArgs, _
             ByRef editHandle As SdoShapeEditHandle, _
             offsetX As Double, offsetY As Double)
        ' The ellipse is sized by its bounding box, so handle previews use the rectangle
        ' behaviour.
        Me.DrawEditHandleMovingOfRectType(d, editHandle, offsetX, offsetY)
    End Sub

    ''' <summary>
    ''' ワーク座標のリフレッシュ処理で、座標のリフレッシュ前処理です。
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub RefreshBefore()
        ' The radii are half the size and the centre is the optimized left-bottom point plus the
        ' radii. For example, Width 10, Height 4 and left-bottom (0,0) give rx 5, ry 2 and centre
        ' (5,2).
        Dim rx As Double = Width / 2.0!
        Dim ry As Double = Height / 2.0!
        Dim wp As SdoPoint = GetLeftBottomPoint()
        Dim wp2 As SdoPoint = New SdoPoint( _
            wp.X + Width, wp.Y + Height)

        '角度を０として座標を最適化
        wp.Optimize(wp2)

        Dim centerP As SdoPoint = New SdoPoint(wp.X + rx, wp.Y + ry)

        ' These generated points replace WorkDatas and are what every rotated drawing path reads.
        WorkDatas.Import(SdoTools.CreateEllipsePoints( _
            centerP, rx, ry, CircleDivMinCount, CircleDivMaxLineLength))
    End Sub

    ''' <summary>
    ''' シェイプの大きさを変えます。
    ''' </summary>
    ''' <param name="pin">既定点</param>
    ''' <param name="scaleXValue">X座標の変形率</param>
    ''' <param name="scaleYValue">Y座標の変形率</param>
    ''' <remarks>変形後は初期座標として取り込みます。
    ''' 座標のリフレッシュは行われません。</remarks>
    Public Overrides Sub ChangeScale(pin As SdoPoint, _
            scaleXValue As Double, scaleYValue As Double)

        ' Each child is scaled about the same pin and refreshed at once, before this shape's own
        ' values change.
        For Each key As Integer In ChildShapeKeys
            With _ownerCollection(key)
                .ChangeScale(pin, scaleXValue, scaleYValue)
                .Refresh()
            End With
        Next

        '中心座標
        _pin.X = pin.X + (_pin.X - pin.X) * scaleXValue
        _pin.Y = pin.Y + (_pin.Y - pin.Y) * scaleYValue

        ' The pin has just been moved away from the fixed point by the scale factors: fixed X 0,
        ' pin X 10 and scale 2 give 20. The size scales by the same factors.
        Width *= scaleXValue
        Height *= scaleYValue

        ' Function points move about the fixed point in the same way. WorkDatas is not rebuilt
        ' here.
        For i As Integer = 0 To FunctionPoints.Count - 1
            FunctionPoints(i).Location.X = pin.X + (FunctionPoints(i).Location.X - pin.X) * scaleXValue
            FunctionPoints(i).Location.Y = pin.Y + (FunctionPoints(i).Location.Y - pin.Y) * scaleYValue
        Next
    End Sub
End Class
