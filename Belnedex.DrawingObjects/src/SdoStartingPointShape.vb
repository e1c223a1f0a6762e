' Draws a synchronization point as a one-pixel marker at the centre, surrounded by two circles at
' three-quarters and full radius, where the radius is a fixed constant. StandardDrawShape draws it
' with a pen made from the draw arguments and skips it when StartingPointDraw is off. DrawMovingMe
' repeats the same steps at the offset centre with the mouse-action pen. Any edit-handle drag
' moves the whole shape. RefreshBefore and GetRectRegion both use GetMaxRadius, so the outline,
' the bounds and the drawn outer ring agree.
Imports System.Drawing

''' <summary>
''' 図面間表示位置同期点シェイプデータを表します。
''' </summary>
<Serializable()> _
Public Class SdoStartingPointShape
    Inherits SdoShape

    Public Sub New(ByVal ownerCollection As SdoShapeCollection, ByVal key As Integer, ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

    ''' <summary>
    ''' シェイプ種別を取得します。
    ''' </summary>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.図面間表示位置同期点
        End Get
    End Property

    ''' <summary>
    ''' シェイプ次元を取得します。
    ''' </summary>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元0
        End Get
    End Property

    Public Overrides Sub StandardDrawShape(ByVal shape As SdoShape, ByVal d As SdoShapeDrawArgs)
        If d.StartingPointDraw = False Then
            Return
        End If
        ' Drawing reads everything from the passed shape rather than Me.
        Dim sp As SdoStartingPointShape = shape
        Dim g As SdoDevice = d.Device
        Dim pen As SdoDrawPen = sp.CreateDrawPen(d)
        Dim p As SdoPoint
        p = New SdoPoint(sp.Center)

        With g.Graph
            Dim pint As Point = g.GetDevicePoint(p)
            ' The marker is drawn in device pixels, a 2×2 square around the point and a 1×1 square
            ' at it, so its size stays fixed at any zoom.
            .DrawRectangle(pen.Pen, pint.X - 1, pint.Y - 1, 2, 2)
            .DrawRectangle(pen.Pen, pint.X, pint.Y, 1, 1)
        End With

        Dim mr As Double = sp.GetMaxRadius
        ' The inner ring is three-quarters of the fixed radius. For example, a radius of 4 gives
        ' an inner radius of 3.
        Dim r As Double = mr * ((3) / 4)

        ' The ellipse is given the square spanning the centre ±r in drawing coordinates, so both
        ' rings scale with the view unlike the pixel marker.
        g.DrawEllipse(pen.Pen, p.X - r, p.Y - r, p.X + r, p.Y + r)

        r = mr
        g.DrawEllipse(pen.Pen, p.X - r, p.Y - r, p.X + r, p.Y + r)

        sp = Nothing
    End Sub

    Protected Overrides Sub DrawMovingMe(ByVal d As SdoMouseActionDrawArgs, ByVal offsetX As Double, ByVal offsetY As Double)

        Dim g As SdoDevice = d.Device
        Dim pen As Pen = d.DrawPen
        Dim p As SdoPoint
        p = New SdoPoint(Me.Center.X + offsetX, Me.Center.Y + offsetY)

        With g.Graph
            Dim pint As Point = g.GetDevicePoint(p)
            .DrawRectangle(pen, pint.X - 1, pint.Y - 1, 2, 2)
            .DrawRectangle(pen, pint.X, pint.Y, 1, 1)
        End With

        Dim mr As Double = Me.GetMaxRadius
        Dim r As Double = mr * ((3) / 4)

        g.DrawEllipse(pen, p.X - r, p.Y - r, p.X + r, p.Y + r)

        r = mr
        g.DrawEllipse(pen, p.X - r, p.Y - r, p.X + r, p.Y + r)
    End Sub

    ''' <summary>
    ''' 指定された編集点シェイプの移動作図を行います。
    ''' </summary>
    ''' <param name="d">描画情報</param>
    ''' <param name="editHandle">編集点情報</param>
    ''' <param name="offsetX">X軸方向の移動距離</param>
    ''' <param name="offsetY">Y軸方向の移動距離</param>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, ByRef editHandle As SdoShapeEditHandle, ByVal offsetX As Double, ByVal offsetY As Double)
        ' The shape is a single point, so every handle type moves it whole.
        Me.DrawMoving(d, offsetX, offsetY)
    End Sub

    Protected Overrides Sub RefreshBefore()
        ' The pin always follows the centre, whatever the pin type.
        _pin = Me.Center
        ' The outline stored for the shape is the outer circle, split into segments according to
        ' the shape's circle-division settings.
        Me.WorkDatas.Import(SdoTools.CreateCirclePoints(Me.Center, Me.GetMaxRadius, Me.CircleDivMinCount, Me.CircleDivMaxLineLength))
    End Sub

    ''' <summary>
    ''' 全体包括矩形情報を取得します。
    ''' </summary>
    ''' <param name="isLineWidth">ペン幅を反映する場合にTrue</param>
    Protected Overrides Function GetRectRegion(Optional ByVal isLineWidth As Boolean = False) As SdoRectRegion
        Dim mr As Double = Me.GetMaxRadius
        ' The top edge is centre Y + mr and the bottom is centre Y − mr. Optimize is then applied
        ' to the region.
        Dim rgn As New SdoRectRegion(Me.Center.X - mr, Me.Center.Y + mr, Me.Center.X + mr, Me.Center.Y - mr)
        rgn.Optimize()
        Return rgn
    End Function

#Region "外形寸法取得"
    ''' <summary>
    ''' 中心から外周への最大距離を獲得します。(mm)
    ''' </summary>
    Public Function GetMaxRadius() As Double
        ' The radius comes from a constant, so every synchronization point has the same size in
        ' millimetres.
        Return SdoConstants.ShapeStartingPointHarfMM
    End Function
#End Region
End Class
