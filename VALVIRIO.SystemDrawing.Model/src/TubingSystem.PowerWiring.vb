' Defines two power-wiring data items nested in TubingSystem, each tied to a drawing shape whose
' Tag points back to the item. A decoration line holds two end points and a colour, and
' TakeInShapeParam refreshes them from its polyline. LoadXml and AppendXml save and restore those
' values with an embedded Shape element. A pull box keeps its page so that floor and colour
' changes reach the group's child shapes.
Imports System.Xml
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    ''' <summary>電源配線装飾線情報</summary>
    Public Class PowerDecorationLineData
        Inherits PowerBaseData

        ''' <summary>始点</summary>
        Public Property Pin1 As SdoPoint

        ''' <summary>終点</summary>
        Public Property Pin2 As SdoPoint

        ''' <summary>SDO図形オブジェクト</summary>
        Public Property Shape As SdoPolylineShape

        ''' <summary>コンストラクタ(xmlインポート用)</summary>
        Public Sub New()
        End Sub

        ''' <summary>描画済みの線から作成する</summary>
        Public Sub New(ByVal lineShape As SdoPolylineShape, Optional ByVal floorKey As Integer = 0)
            ' Pin1 and Pin2 keep their defaults here until TakeInShapeParam reads them from the
            ' vertices.
            lineShape.Tag = Me
            Me.Shape = lineShape
            Me.DrawColor = lineShape.LineColor
            Me.FloorKey = floorKey
        End Sub

        ''' <summary>
        ''' 装飾線マークから作成する: the segment mark(0) to mark(1) becomes a power-wire line on the
        ''' active floor's layer; a mark with fewer than two points leaves every property at its default.
        ''' </summary>
        Public Sub New(ByVal page As SdoPage, ByVal ts As TubingSystem, ByVal mark As List(Of SdoPoint))
            ' Only mark(0) and mark(1) are used, so a three-point mark draws just its first
            ' segment.
            If 1 < mark.Count Then
                ' The layer key is converted for the active floor, and the colour comes from the
                ' shared drawing configuration rather than from the mark.
                Me.Shape = CreateShape(page, CType(ts.ConvertToActiveFloorLayerKey(4), GlobalModule.ReservedLayerKeys), mark(0), mark(1), GlobalModule.SpgDrawingConfig.PowerSupplyWire_Single)
                Me.FloorKey = ts.ActiveFloorKey
                ' Copies the new shape's end vertices and colour into Pin1, Pin2 and DrawColor.
                Me.TakeInShapeParam()
            End If
        End Sub

        ''' <summary>SDO図形オブジェクトの作成: a solid line from pin1 to pin2.</summary>
        Public Function CreateShape(ByVal page As SdoPage, ByVal layer As GlobalModule.ReservedLayerKeys, ByVal pin1 As SdoPoint, ByVal pin2 As SdoPoint, ByVal drawColor As Color) As SdoPolylineShape
            ' The Tag lets code scanning the page's shapes find the owning data item.
            Dim result As SdoPolylineShape = page.Shapes.AddPolyline(layer)
            result.Tag = Me
            result.Vertexes.Add(pin1.X, pin1.Y)
            result.Vertexes.Add(pin2.X, pin2.Y)
            result.LineColor = drawColor
            result.LineWidth = 1
            ' Clearing the print widths leaves printing to the plain LineWidth of 1.
            result.LinePrintWidth.Items.Clear()
            result.LineStyle = Drawing2D.DashStyle.Solid
            result.Refresh()
            Return result
        End Function

        ''' <summary>Shapeの情報をもとにプロパティを設定</summary>
        Public Sub TakeInShapeParam()
            If Me.Shape IsNot Nothing Then
                ' This needs at least one vertex; for a polyline with more than two, the middle
                ' vertices are ignored.
                Pin1 = Me.Shape.Vertexes.Item(0)
                Pin2 = Me.Shape.Vertexes.Item(Me.Shape.Vertexes.Count - 1)
                DrawColor = Me.Shape.LineColor
            End If
        End Sub

        ''' <summary>インポート</summary>
        ''' <param name="item">インポート元</param>
        ''' <param name="shapeImport">図形のインポートを行う場合:true</param>
        ''' <param name="page">shape がインポートされる対象ページ</param>
        Public Overloads Sub Import(ByVal item As PowerDecorationLineData, ByVal shapeImport As Boolean, Optional ByRef page As SdoPage = Nothing)
            ' Pins are copied even when the shape is not, so the data can differ from an existing
            ' shape's geometry.
            MyBase.Import(item)
            Me.Pin1 = item.Pin1
            Me.Pin2 = item.Pin2

            If shapeImport AndAlso page IsNot Nothing AndAlso item.Shape IsNot Nothing Then
                ' An existing shape is reused, so Import overwrites it instead of adding a second
                ' polyline to the page.
                If Shape Is Nothing Then
                    Shape = page.Shapes.AddPolyline(-1)
                End If
                Shape.Import(item.Shape)
                Shape.Refresh()
                ' Set after Import so the Tag ends up on this object whatever Import copied from
                ' item.Shape.
                Shape.Tag = Me
            End If
        End Sub

#Region "xml"
        Public Sub LoadXml(ByVal page As SdoPage, ByVal element As XmlElement)
            ' Missing attributes read as "0"; CDbl parses with the current culture, matching the
            ' CStr used in AppendXml.
            Me.Pin1 = New SdoPoint(CDbl(XmlTools.GetAttributeValue(element, "x1", "0")), CDbl(XmlTools.GetAttributeValue(element, "y1", "0")))
            Me.Pin2 = New SdoPoint(CDbl(XmlTools.GetAttributeValue(element, "x2", "0")), CDbl(XmlTools.GetAttributeValue(element, "y2", "0")))
            ' Only RGB is stored, so the loaded colour is always opaque (alpha 255).
            Me.DrawColor = Color.FromArgb(CInt(XmlTools.GetAttributeValue(element, "R", "0")), CInt(XmlTools.GetAttributeValue(element, "G", "0")), CInt(XmlTools.GetAttributeValue(element, "B", "0")))
            Me.DrawColorType = CType(CInt(XmlTools.GetAttributeValue(element, "DrawColorType", "0")), PowerBaseData.ColorType)
            Me.FloorKey = CInt(XmlTools.GetAttributeValue(element, "FloorKey", "0"))
            Me.UniqueKey = CInt(XmlTools.GetAttributeValue(element, "UniqueKey", "0"))

            ' Cleared first so a previous shape reference does not survive a load with no Shape
            ' element.
            Me.Shape = Nothing
            If element.Item("Shape") IsNot Nothing Then
                ' The cast throws if the stored shape is not a polyline.
                Me.Shape = CType(page.Shapes.Add(element.Item("Shape"), Nothing), SdoPolylineShape)
                Me.Shape.Tag = Me
            End If
        End Sub

        Public Function AppendXml(ByVal parent As XmlElement) As XmlElement
            Dim element As XmlElement = XmlTools.AppendElement(parent, "Item")

            XmlTools.AppendValue(element, "x1", CStr(Me.Pin1.X))
            XmlTools.AppendValue(element, "y1", CStr(Me.Pin1.Y))
            XmlTools.AppendValue(element, "x2", CStr(Me.Pin2.X))
            XmlTools.AppendValue(element, "y2", CStr(Me.Pin2.Y))
            XmlTools.AppendValue(element, "R", Me.DrawColor.R.ToString())
            XmlTools.AppendValue(element, "G", Me.DrawColor.G.ToString())
            XmlTools.AppendValue(element, "B", Me.DrawColor.B.ToString())
            XmlTools.AppendValue(element, "DrawColorType", CInt(Me.DrawColorType).ToString())
            XmlTools.AppendValue(element, "FloorKey", CStr(Me.FloorKey))
            XmlTools.AppendValue(element, "UniqueKey", CStr(Me.UniqueKey))

            ' The Shape element is written only when a shape exists, which is what LoadXml checks
            ' for.
            If Me.Shape IsNot Nothing Then
                Dim shapeElem As XmlElement = XmlTools.AppendElement(element, "Shape")
                Me.Shape.AppendXml(shapeElem)
            End If

            Return element
        End Function
#End Region
    End Class

    ''' <summary>電源配線プルボックス情報</summary>
    Public Class PullBoxData
        Inherits PowerBaseData

        ''' <summary>プルボックスのグループ図形</summary>
        Public Property Shape As SdoGroupShape

        ''' <summary>グループの子図形を持つページ</summary>
        Private _page As SdoPage

        Public Sub New(ByVal groupShape As SdoGroupShape, ByVal floorKey As Integer, ByVal page As SdoPage)
            groupShape.Tag = Me
            Me.Shape = groupShape
            Me.FloorKey = floorKey
            ' The page is needed because the group stores only child keys, not child shapes.
            _page = page
        End Sub

        ''' <summary>Shapeの情報をもとにプロパティを設定</summary>
        Public Sub TakeInShapeParam()
            If Me.Shape IsNot Nothing Then
                Me.Pin = Me.Shape.Pin
            End If
        End Sub

        ''' <summary>所属階を変え、図形を同じ階のレイヤーへ移す</summary>
        Public Sub SetFloorKey(ByVal floorKey As Integer)
            Me.FloorKey = floorKey
            If Me.Shape Is Nothing Then Return
            ' The group and each child are moved to the same floor's version of their own layer.
            Me.Shape.LayerKey = ConvertToFloorLayerKey(Me.Shape.LayerKey, floorKey)
            For Each childKey As Integer In Me.Shape.ChildShapeKeys
                ' Child keys no longer on the page are skipped rather than failing.
                If _page.Shapes.Contains(childKey) Then
                    _page.Shapes(childKey).LayerKey = ConvertToFloorLayerKey(_page.Shapes(childKey).LayerKey, floorKey)
                End If
            Next
        End Sub

        ''' <summary>グループの子図形の線色を変える</summary>
        Public Sub SetDrawColor(ByVal color As Color)
            ' DrawColor is updated even when there is no shape.
            Me.DrawColor = color
            If Me.Shape Is Nothing Then Return
            For Each childKey As Integer In Me.Shape.ChildShapeKeys
                If _page.Shapes.Contains(childKey) Then
                    _page.Shapes(childKey).LineColor = color
                    _page.Shapes(childKey).Refresh()
                End If
            Next
            ' The group is refreshed after its children so it shows their new colour.
            Me.Shape.Refresh()
        End Sub
    End Class

End Class
