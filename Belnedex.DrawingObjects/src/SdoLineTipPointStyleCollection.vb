' Builds the built-in line-tip styles: arrow, circle, square and diamond. Each is a single black,
' filled, closed template shape drawn around the origin and placed in the style's ShapeList.
' SdoLineTipPointStyleInfo later clones a template, moves its pin to the line end and rotates it
' along the line, so the coordinates here are relative to that pin. CreateItem supplies the item
' type that MyBase.Add uses.
Imports Belnedex.DrawingObjects.BaseCollections

''' <summary>
''' 線分先端の見栄えの定義の定義コレクション
''' </summary>
Public Class SdoLineTipPointStyleCollection
    Inherits DataCountKeyCollectionBase(Of SdoLineTipPointStyleCollection, SdoLineTipPointStyle)

    ''' <summary>
    ''' コンストラクタ(既定の図形インスタンスを設定する)
    ''' </summary>
    Public Sub New()
        '矢印
        With MyBase.Add("矢印")
            ' The apex sits at the pin (0, 0) and points along +X, with the base 300 units back.
            ' After rotation the triangle lies back along the line, and its point lands on the
            ' tip.
            Dim shape As New SdoPolylineShape(Nothing, -1, -1)
            shape.PinTypeDirect = SdoShapePinTypes.Custom
            shape.PinDirect = New SdoPoint(0.0, 0.0)
            shape.Vertexes.Add(0.0, 0.0)
            shape.Vertexes.Add(-300.0, 150.0)
            shape.Vertexes.Add(-300.0, -150.0)
            shape.FillDraw = True
            shape.FillColor = Color.Black
            shape.Closed = True
            shape.Refresh()
            .ShapeList.Add(shape)

            ' Only the arrow turns on AdjustableArrowCapUse.
            .AdjustableArrowCapUse = True
        End With
        '円
        With MyBase.Add("円")
            Dim shape As New SdoCircleShape(Nothing, -1, -1)
            shape.PinType = SdoShapePinTypes.CenterMiddle
            shape.Pin = New SdoPoint(0.0, 0.0)
            ' The center is tied to the pin, so the circle is centered on the line end. A radius
            ' of 150 gives a width of 300.
            shape.Center = shape.Pin
            shape.Radius = 150.0
            shape.FillDraw = True
            shape.FillColor = Color.Black
            shape.Closed = True
            shape.Refresh()
            .ShapeList.Add(shape)
        End With
        '四角
        With MyBase.Add("四角")
            Dim shape As New SdoRectangleShape(Nothing, -1, -1)
            shape.PinType = SdoShapePinTypes.CenterMiddle
            shape.Pin = New SdoPoint(0.0, 0.0)
            ' With CenterMiddle, the 300 × 300 square is centered on the tip.
            shape.Width = 300.0
            shape.Height = 300.0
            shape.FillDraw = True
            shape.FillColor = Color.Black
            shape.Closed = True
            shape.Refresh()
            .ShapeList.Add(shape)
        End With
        '菱形
        With MyBase.Add("菱形")
            Dim shape As New SdoPolylineShape(Nothing, -1, -1)
            shape.PinType = SdoShapePinTypes.CenterMiddle
            shape.Pin = New SdoPoint(0.0, 0.0)
            ' Vertices at ±150 on each axis make a 300-wide diamond centered on the pin. Every
            ' template is 300 across at its narrowest, so a style with the default minimum scale
            ' of 2.0 is enlarged once the line width exceeds 150.
            shape.Vertexes.Add(150.0, 0.0)
            shape.Vertexes.Add(0.0, 150.0)
            shape.Vertexes.Add(-150.0, 0.0)
            shape.Vertexes.Add(0.0, -150.0)
            shape.FillDraw = True
            shape.FillColor = Color.Black
            shape.Closed = True
            shape.Refresh()
            .ShapeList.Add(shape)
        End With
    End Sub

    ''' <summary>
    ''' アイテムを生成して返す
    ''' </summary>
    ''' <param name="key">アイテムに設定するキー値</param>
    ''' <returns>生成したアイテム</returns>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        ' Called through the base collection whenever it adds an item, so every item knows its
        ' owner and key.
        Return New SdoLineTipPointStyle(Me, key)
    End Function

End Class
