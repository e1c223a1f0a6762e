' Models a print page built from several tubing-system drawings. Each PrintItemDetail says which
' system, floor and input mode to draw, and at what point. LoadXml reads the details and resolves
' their system and floor objects by key, so it must run before InitShapes, which reads
' detail.TubingSystem. InitShapes copies the matching shapes from each system's page into a target
' collection. It shifts them into place and wraps them in one group per detail, tagged with that
' detail. The page is square, with a side of BlockCount * 200.
Imports System.Drawing
Imports Belnedex.DrawingObjects

Public Class SystemDiaglamPrintItem
    Inherits DocumentDataCountKeyObjectItemBase(Of SystemDiaglamPrintItems, SystemDiaglamPrintItem)

    Private _details As List(Of PrintItemDetail) = Nothing
    ''' <summary>
    ''' The initializer sets only the field; the constructor then sets it again through the property
    ''' so that _size is filled too.
    ''' </summary>
    Private _blockCount As Integer = GlobalModule.SpgDrawingConfig.PrintItemBlockCount
    Private _size As New Size

    Public Sub New(ownerCollection As SystemDiaglamPrintItems, key As Integer)
        MyBase.New(ownerCollection, key)

        _details = New List(Of PrintItemDetail)
        ' Size is updated only by the BlockCount setter. The constructor and LoadXml set the
        ' block count through that setter.
        BlockCount = GlobalModule.SpgDrawingConfig.PrintItemBlockCount

    End Sub

    Public Enum OrientationMode
        Landscape = 1
        Portrait = 2
    End Enum

    Public ReadOnly Property Details As List(Of PrintItemDetail)
        Get
            Return _details
        End Get
    End Property


    ''' <summary>
    ''' Size is a structure, so callers receive a copy and cannot change the page size through it.
    ''' </summary>
    Public ReadOnly Property Size As Size
        Get
            Return _size
        End Get
    End Property

    Public Property BlockCount As Integer
        Get
            Return _blockCount
        End Get
        Set(value As Integer)
            ' Both sides are 200 units per block, so a block count of 3 gives a 600x600 page.
            _blockCount = value
            _size.Width = _blockCount * 200
            _size.Height = _blockCount * 200
        End Set
    End Property

    Private _orientation As OrientationMode = OrientationMode.Landscape

    Public Property Orientation As OrientationMode
        Get
            Return _orientation
        End Get
        Set(value As OrientationMode)
            _orientation = value
        End Set
    End Property

#Region "IO"

    Public Overrides Sub LoadXml(parent As Xml.XmlElement)
        MyBase.LoadXml(parent)

        ' A stored 0 falls back to the configured block count, again through the setter so the
        ' size stays in step.
        BlockCount = ConvertValue.ToInt(XmlTools.GetValue(parent, "BlockCount"))
        If _blockCount = 0 Then BlockCount = GlobalModule.SpgDrawingConfig.PrintItemBlockCount

        _orientation = CType(ConvertValue.ToInt(XmlTools.GetValue(parent, "Orientation")), OrientationMode)
        ' Nothing for an enum is 0, so a stored 0 becomes Landscape.
        If _orientation = Nothing Then _orientation = OrientationMode.Landscape

        ' The "PrintItemDetails" element must exist, and each of its children is one detail.
        For Each xChild As Xml.XmlElement In parent.Item("PrintItemDetails").ChildNodes
            Dim detail As New PrintItemDetail
            detail.LoadXml(xChild)
            detail.TubingSystem = _ownerCollection.Document.TubingSystems.Item(detail.TubingSystemKey)
            ' The floor is resolved under the same condition that PrintItemDetail.Text uses.
            ' Otherwise Floor stays Nothing, while FloorKey keeps the value that was loaded.
            If detail.TubingSystem.Floors.Any AndAlso detail.TubingSystem.FloorStructure = FloorStructureKey.Building Then detail.Floor = detail.TubingSystem.Floors.Item(detail.FloorKey)
            _details.Add(detail)

        Next

    End Sub

    Public Overrides Sub AppendXml(parent As Xml.XmlElement)
        MyBase.AppendXml(parent)
        XmlTools.AppendValue(parent, "BlockCount", _blockCount.ToString)
        XmlTools.AppendValue(parent, "Orientation", _orientation)
        Dim xDetails As Xml.XmlElement = XmlTools.AppendElement(parent, "PrintItemDetails")
        For Each detail As PrintItemDetail In _details
            detail.AppendXml(XmlTools.AppendElement(xDetails, "Item"))
        Next
    End Sub

#End Region

#Region "Component"

    Public Sub InitShapes(shapes As SdoShapeCollection, Optional page As SdoPage = Nothing)

        For Each detail As PrintItemDetail In _details

            ' Four common layers are always included; each input mode adds its own. A type outside
            ' the three cases keeps only the common four.
            Dim layers As New List(Of ReservedLayerKeys)
            layers.Add(ReservedLayerKeys.Unit)
            layers.Add(ReservedLayerKeys.UnitComment)
            layers.Add(ReservedLayerKeys.Information)
            layers.Add(ReservedLayerKeys.FreeText)
            Select Case detail.Type
                Case InputModeTypes.冷媒配管
                    layers.Add(ReservedLayerKeys.RefrigerantTubing)
                    layers.Add(ReservedLayerKeys.TubingLength)
                    layers.Add(ReservedLayerKeys.Accessories)
                    layers.Add(ReservedLayerKeys.Branch)
                    layers.Add(ReservedLayerKeys.RefrigerantInformation)
                    layers.Add(ReservedLayerKeys.TubeAccessories)
                    layers.Add(ReservedLayerKeys.FreeText_RefrigerantTubing)
                    layers.Add(ReservedLayerKeys.JointsInforMation)
                    layers.Add(ReservedLayerKeys.Controllers)
                Case InputModeTypes.操作配線
                    layers.Add(ReservedLayerKeys.ControlWiring)
                    layers.Add(ReservedLayerKeys.Controllers)
                    layers.Add(ReservedLayerKeys.GroupControlWire)
                    layers.Add(ReservedLayerKeys.ControlWiringDecoration)
                    layers.Add(ReservedLayerKeys.FreeText_ControlWiring)
                Case InputModeTypes.冷媒配管_操作配線
                    layers.Add(ReservedLayerKeys.RefrigerantTubing)
                    layers.Add(ReservedLayerKeys.TubingLength)
                    layers.Add(ReservedLayerKeys.Accessories)
                    layers.Add(ReservedLayerKeys.Branch)
                    layers.Add(ReservedLayerKeys.RefrigerantInformation)
                    layers.Add(ReservedLayerKeys.TubeAccessories)
                    layers.Add(ReservedLayerKeys.FreeText_RefrigerantTubing)
                    layers.Add(ReservedLayerKeys.JointsInforMation)
                    layers.Add(ReservedLayerKeys.Controllers)
                    layers.Add(ReservedLayerKeys.ControlWiring)
                    layers.Add(ReservedLayerKeys.GroupControlWire)
                    layers.Add(ReservedLayerKeys.ControlWiringDecoration)
                    layers.Add(ReservedLayerKeys.FreeText_ControlWiring)
            End Select

            ' Only the listed layers are made visible; the others keep their current visibility.
            If Not page Is Nothing Then
                For Each label As ReservedLayerKeys In layers
                    page.Layers.Item(label).Visible = True
                Next
            End If

            Dim ts As TubingSystem = detail.TubingSystem
            Dim shapeRect As SdoRectRegion = ts.BorderRect
            Dim pt As New SdoPoint(0, 0)
            ' This offset moves the system's border so that its left edge sits at Point.X and its
            ' top edge Y2 sits at page height minus Point.Y. Example: X1=100, Y2=500,
            ' Point=(50,30), block count 3 give pt=(-50,70), so a pin at (100,500) moves to
            ' (50,570).
            pt.X = -(shapeRect.X1) + detail.Point.X
            pt.Y = _blockCount * 200 - shapeRect.Y2 - detail.Point.Y
            Dim shapeList As New SdoShapeList
            For Each shape As SdoShape In ts.SdoPage.Shapes
                ' A layer key packs floor and layer together: LayerKey \ 1000 is the floor key and
                ' Mod 1000 is the reserved layer, so 2005 means floor 2, layer 5.
                If shape.LayerKey \ 1000 = detail.FloorKey Then
                    If layers.Contains(shape.LayerKey Mod 1000) Then
                        ' Connection points are not copied to the print, nor groups (as the paste preview
                        ' leaves them out): their children are copied one by one.
                        If Not shape.ShapeType = SdoShapeTypes.点 AndAlso Not shape.ShapeType = SdoShapeTypes.グループ Then
                            Dim sdoshape As SdoShape = shapes.Add(shape.ShapeType, -1, -1)
                            sdoshape.Import(shape)
                            ' The floor part is removed, so the copy sits on a plain reserved
                            ' layer of the print page, the same key that page.Layers uses above.
                            sdoshape.LayerKey = sdoshape.LayerKey Mod 1000
                            sdoshape.Pin = New SdoPoint(sdoshape.Pin.X + pt.X, sdoshape.Pin.Y + pt.Y)
                            sdoshape.Refresh()
                            shapeList.Add(sdoshape)
                        End If
                    End If
                End If
            Next

            ' Polylines get ZOrder(0) in list order before the group is formed.
            For Each sh As SdoShape In shapeList
                If sh.ShapeType = SdoShapeTypes.ポリライン Then
                    sh.ZOrder(0)
                End If
            Next
            Dim sdoGroup As SdoShape = shapes.AddGroup(shapeList, -1)
            ' The tag lets code holding a group on the print page find the detail it was built
            ' from.
            sdoGroup.Tag = detail
        Next

    End Sub

#End Region

End Class
