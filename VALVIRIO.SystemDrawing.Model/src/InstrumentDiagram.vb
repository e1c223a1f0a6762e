' Holds one instrument diagram page as typed lists of drawing shapes, together with grid, font,
' orientation and background-image settings. The shapes are wiring and pipe polylines, their
' decorations, free lines, arcs, rectangles, circles, ellipses, texts, images, controllers, system
' items and legends. AppendXml writes everything under one XML element, and LoadXml rebuilds it
' from that element, creating shapes in LocalShapes and resolving controllers and images through a
' Document. Z-order travels through ShapeZOrders: SaveZOrders reads positions from a live SdoPage
' before AppendXml writes them, and LoadXml refills the map. Import copies another diagram's
' shapes onto this object's SdoPage and carries their positions across, while ImageItems groups
' image shapes that share an image key and extension.
Imports System.Drawing
Imports Belnedex.DrawingObjects


<Serializable> Public Class InstrumentDiagram
    Public Property Key As Integer = 0
    Public Property TabName As String = String.Empty
    ''' <summary>
    ''' Import creates every copied shape on this page. When it is Nothing, Import still copies
    ''' settings, controllers (without shapes), system items and comments, but no polylines, plain
    ''' shapes, images or legends.
    ''' </summary>
    Public Property SdoPage As SdoPage = Nothing
    ''' <summary>
    ''' The grid defaults to 10 by 7 blocks; LoadXml overwrites both counts from the XML without
    ''' keeping these defaults.
    ''' </summary>
    Public Property BlockCountX As Integer = 10
    Public Property BlockCountY As Integer = 7

    ''' <summary>
    ''' LoadXml replaces this default only when the stored text parses as a Single.
    ''' </summary>
    Public Property FontHeight As Single = 10

    ''' <summary>
    ''' Defaults to the enum member with value 2. AppendXml stores the enum as its integer value,
    ''' and LoadXml replaces it only when the source element carries an Orientation attribute.
    ''' </summary>
    Public Property Orientation As SdoPaperOrientations = CType(2, SdoPaperOrientations)

    ''' <summary>
    ''' Wiring polylines, one list per kind, each written to its own element (RS485, Uh, Uv, ab,
    ''' Pipe). The kind is not stored per shape; LoadXml restores it as a GlobalModule.WireKinds Tag
    ''' from the element the shape sits under.
    ''' </summary>
    Public Property Rs485Shapes As List(Of SdoPolylineShape)
    Public Property UhShapes As List(Of SdoPolylineShape)
    Public Property UVShapes As List(Of SdoPolylineShape)
    Public Property ABShapes As List(Of SdoPolylineShape)
    Public Property PipeShapes As List(Of SdoPolylineShape)

    ''' <summary>
    ''' Decoration polylines, stored under UvDeco, AbDeco, UhDeco and UserDeco and tagged on load
    ''' with the matching decoration wire kind.
    ''' </summary>
    Public Property UVDecoShapes As List(Of SdoPolylineShape)
    Public Property ABDecoShapes As List(Of SdoPolylineShape)
    Public Property UHDecoShapes As List(Of SdoPolylineShape)
    Public Property UserDecoShapes As List(Of SdoPolylineShape)

    ''' <summary>
    ''' LoadXml tags loaded lines with WireKinds.User_Line; curves, squares, circles, rounds and
    ''' texts are not re-tagged on load.
    ''' </summary>
    Public Property Lines As List(Of SdoLineShape)
    Public Property Curves As List(Of SdoArcShape)
    Public Property Squares As List(Of SdoRectangleShape)
    Public Property Circles As List(Of SdoCircleShape)
    Public Property Rounds As List(Of SdoEllipseShape)
    Public Property Texts As List(Of SdoTextShape)
    Public Property Images As List(Of SdoImageShape)
    ''' <summary>
    ''' Each controller pairs a CentralControllers entry with its image shape. Each comment points
    ''' from a controller shape to text shapes held in Texts, and only their keys are saved.
    ''' </summary>
    Public Property Controllers As List(Of CtrlItem)
    Public Property CtrlComments As List(Of InstDiagComment)
    ''' <summary>
    ''' System items keep their own ZOrder field (-1 when unknown) instead of an entry in
    ''' ShapeZOrders. They are saved as keys and a pin point rather than as shape XML.
    ''' </summary>
    Public Property SysItems As List(Of SysItem)
    Public Property Legends As List(Of LegendItem)

    ''' <summary>
    ''' Only the path, location and scale of the background image are saved; the BackImage object
    ''' itself is neither written nor loaded here.
    ''' </summary>
    Public Property BackImagePath As String = String.Empty
    Public Property BackImage As Image = Nothing
    Public Property BackImageLocation As System.Drawing.Point = Nothing
    Public Property BackImageScale As Integer = 100

    ''' <summary>
    ''' LoadXml creates its shapes in this collection, which is built without a page. After a load,
    ''' the lists reference these shapes rather than shapes on SdoPage.
    ''' </summary>
    Public Property LocalShapes As SdoShapeCollection = Nothing
    Private _loadNodeBak As Xml.XmlElement = Nothing
    ''' <summary>
    ''' Maps a shape object to its z-order position. SaveZOrders, LoadXml and Import each clear it
    ''' before filling it, and AppendXml reads it. SaveZOrders fills it with Dictionary.Add, so the
    ''' same shape object in two lists would throw on its second entry.
    ''' </summary>
    Public Property ShapeZOrders As Dictionary(Of SdoShape, Integer)
    ''' <summary>
    ''' Groups image shapes by image key and extension. AddImageInfoForXml writes a group's key and
    ''' extension next to each image, and LoadImageItem rebuilds the groups on load.
    ''' </summary>
    Public Property ImageItems As List(Of ImageItem)
    ''' <summary>
    ''' Creates every list, the z-order map and LocalShapes empty and puts the background image at
    ''' the origin, so no list of a new diagram is Nothing.
    ''' </summary>
    Public Sub New()
        Me.Rs485Shapes = New List(Of SdoPolylineShape)
        Me.UhShapes = New List(Of SdoPolylineShape)
        Me.UVShapes = New List(Of SdoPolylineShape)
        Me.ABShapes = New List(Of SdoPolylineShape)
        Me.PipeShapes = New List(Of SdoPolylineShape)
        Me.UVDecoShapes = New List(Of SdoPolylineShape)
        Me.ABDecoShapes = New List(Of SdoPolylineShape)
        Me.UHDecoShapes = New List(Of SdoPolylineShape)
        Me.UserDecoShapes = New List(Of SdoPolylineShape)

        Me.Lines = New List(Of SdoLineShape)
        Me.Curves = New List(Of SdoArcShape)
        Me.Squares = New List(Of SdoRectangleShape)
        Me.Circles = New List(Of SdoCircleShape)
        Me.Rounds = New List(Of SdoEllipseShape)
        Me.Texts = New List(Of SdoTextShape)
        Me.Images = New List(Of SdoImageShape)
        Me.Controllers = New List(Of CtrlItem)
        Me.CtrlComments = New List(Of InstDiagComment)
        Me.SysItems = New List(Of SysItem)
        Me.Legends = New List(Of LegendItem)
        Me.LocalShapes = New SdoShapeCollection(Nothing)
        Me.ShapeZOrders = New Dictionary(Of SdoShape, Integer)
        Me.ImageItems = New List(Of ImageItem)
        Me.BackImageLocation = New System.Drawing.Point(0, 0)
    End Sub
    ''' <summary>
    ''' Writes the settings, then one child element per list with an Item per entry, then the
    ''' background values. Call SaveZOrders first: ZOrderPos comes only from ShapeZOrders and each
    ''' SysItem's ZOrder, so missing or stale entries are written as they stand. The element names
    ''' here must match the ones LoadXml reads, including the lower-case "ab".
    ''' </summary>
    Public Sub AppendXml(ByVal parent As Xml.XmlElement)
        XmlTools.AppendValue(parent, "Key", Me.Key.ToString)
        XmlTools.AppendValue(parent, "TabName", Me.TabName.ToString)
        XmlTools.AppendValue(parent, "BlockCountX", Me.BlockCountX.ToString)
        XmlTools.AppendValue(parent, "BlockCountY", Me.BlockCountY.ToString)
        ' FontHeight is formatted with the current culture and LoadXml parses it with
        ' Single.TryParse under the current culture, so the value round-trips while both run with
        ' the same culture.
        XmlTools.AppendValue(parent, "FontHeight", Me.FontHeight.ToString)
        XmlTools.AppendValue(parent, "Orientation", Convert.ToInt32(Me.Orientation).ToString)

        '機器
        Dim contNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Controllers")
        ' Each controller is saved as its CentralControllers key plus its shape XML. LoadXml uses
        ' the key to find the controller again and drops the item when the key is not known.
        For Each ci As CtrlItem In Me.Controllers
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(contNode, "Item")
            XmlTools.AppendValue(itemNode, "ControllerKey", ci.Controller.Key.ToString)
            Dim shapeNode As Xml.XmlElement = XmlTools.AppendElement(itemNode, "Shape")
            ci.Shape.AppendXml(shapeNode)
            Me.AddZOrderForXml(ci.Shape, itemNode)
        Next

        Dim sysItemsNode As Xml.XmlElement = XmlTools.AppendElement(parent, "SysItems")
        For Each si As SysItem In Me.SysItems
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(sysItemsNode, "Item")
            ' No shape XML is stored for a system item: only its keys, its output type as an
            ' integer, its pin point, its floor and its z-order.
            XmlTools.AppendValue(itemNode, "TubingSystemKey", si.TubingSystemKey.ToString)
            XmlTools.AppendValue(itemNode, "VentilatorKey", si.VentilatorKey.ToString)
            XmlTools.AppendValue(itemNode, "VentilatorThumKey", si.VentilatorThumKey)
            XmlTools.AppendValue(itemNode, "OutType", Convert.ToInt32(si.OutType).ToString)
            XmlTools.AppendValue(itemNode, "PointX", si.GroupPin.X.ToString)
            XmlTools.AppendValue(itemNode, "PointY", si.GroupPin.Y.ToString)
            XmlTools.AppendValue(itemNode, "FloorKey", si.FloorKey.ToString)
            Me.AddSysZOrderForXml(si, itemNode)
        Next

        ' The element name is the only record of the wire kind, so renaming any of these elements
        ' changes which list and Tag LoadXml assigns.
        Dim rs485Node As Xml.XmlElement = XmlTools.AppendElement(parent, "RS485")
        For Each rs485 As SdoPolylineShape In Me.Rs485Shapes
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(rs485Node, "Item")
            rs485.AppendXml(itemNode)
            Me.AddZOrderForXml(rs485, itemNode)
        Next

        Dim uhNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Uh")
        For Each uh As SdoPolylineShape In Me.UhShapes
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(uhNode, "Item")
            uh.AppendXml(itemNode)
            Me.AddZOrderForXml(uh, itemNode)
        Next

        Dim uvNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Uv")
        For Each uv As SdoPolylineShape In Me.UVShapes
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(uvNode, "Item")
            uv.AppendXml(itemNode)
            Me.AddZOrderForXml(uv, itemNode)
        Next

        Dim abNode As Xml.XmlElement = XmlTools.AppendElement(parent, "ab")
        For Each ab As SdoPolylineShape In Me.ABShapes
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(abNode, "Item")
            ab.AppendXml(itemNode)
            Me.AddZOrderForXml(ab, itemNode)
        Next

        Dim pipeNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Pipe")
        For Each pipe As SdoPolylineShape In Me.PipeShapes
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(pipeNode, "Item")
            pipe.AppendXml(itemNode)
            Me.AddZOrderForXml(pipe, itemNode)
        Next

        Dim uvdecoNode As Xml.XmlElement = XmlTools.AppendElement(parent, "UvDeco")
        For Each decoObj As SdoPolylineShape In Me.UVDecoShapes
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(uvdecoNode, "Item")
            decoObj.AppendXml(itemNode)
            Me.AddZOrderForXml(decoObj, itemNode)
        Next

        Dim abdecoNode As Xml.XmlElement = XmlTools.AppendElement(parent, "AbDeco")
        For Each decoObj As SdoPolylineShape In Me.ABDecoShapes
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(abdecoNode, "Item")
            decoObj.AppendXml(itemNode)
            Me.AddZOrderForXml(decoObj, itemNode)
        Next

        Dim uhdecoNode As Xml.XmlElement = XmlTools.AppendElement(parent, "UhDeco")
        For Each decoObj As SdoPolylineShape In Me.UHDecoShapes
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(uhdecoNode, "Item")
            decoObj.AppendXml(itemNode)
            Me.AddZOrderForXml(decoObj, itemNode)
        Next

        Dim userdecoNode As Xml.XmlElement = XmlTools.AppendElement(parent, "UserDeco")
        For Each decoObj As SdoPolylineShape In Me.UserDecoShapes
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(userdecoNode, "Item")
            decoObj.AppendXml(itemNode)
            Me.AddZOrderForXml(decoObj, itemNode)
        Next

        Dim linesNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Lines")
        For Each sp As SdoShape In Me.Lines
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(linesNode, "Item")
            sp.AppendXml(itemNode)
            Me.AddZOrderForXml(sp, itemNode)
        Next

        Dim curvesNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Curves")
        For Each sp As SdoShape In Me.Curves
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(curvesNode, "Item")
            sp.AppendXml(itemNode)
            Me.AddZOrderForXml(sp, itemNode)
        Next

        Dim squaresNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Squares")
        For Each sp As SdoShape In Me.Squares
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(squaresNode, "Item")
            sp.AppendXml(itemNode)
            Me.AddZOrderForXml(sp, itemNode)
        Next

        Dim circlesNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Circles")
        For Each sp As SdoShape In Me.Circles
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(circlesNode, "Item")
            sp.AppendXml(itemNode)
            Me.AddZOrderForXml(sp, itemNode)
        Next

        Dim roundsNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Rounds")
        For Each sp As SdoShape In Me.Rounds
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(roundsNode, "Item")
            sp.AppendXml(itemNode)
            Me.AddZOrderForXml(sp, itemNode)
        Next

        ' Texts are written in full here because CtrlComments stores only text keys. LoadXml
        ' resolves those keys against the texts read back from this element.
        Dim textsNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Texts")
        For Each sp As SdoShape In Me.Texts
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(textsNode, "Item")
            sp.AppendXml(itemNode)
            Me.AddZOrderForXml(sp, itemNode)
        Next

        Dim imagesNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Images")
        For Each sp As SdoShape In Me.Images
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(imagesNode, "Item")
            ' The Tag holds the file path or image name that LoadImageItem set. It is saved as
            ' ImagePath so the image can still be found when no usable ImageKey is present.
            If sp.Tag IsNot Nothing Then
                XmlTools.AppendValue(itemNode, "ImagePath", sp.Tag.ToString)
            End If
            sp.AppendXml(itemNode)
            Me.AddZOrderForXml(sp, itemNode)
            ' ImageKey and Extension are added only for shapes that belong to an ImageItem.
            ' Template images registered with key -1 are written with that key, and on load a key
            ' not above zero sends LoadImageItem to the ImagePath branch.
            Me.AddImageInfoForXml(sp, itemNode)
        Next

        ' Comments are saved as references only: the owner controller's shape key and the keys of
        ' its text shapes, whose own XML lives under Texts.
        Dim cmtNode As Xml.XmlElement = XmlTools.AppendElement(parent, "CtrlComments")
        For Each cc As InstDiagComment In Me.CtrlComments
            Dim itemNode As Xml.XmlElement = XmlTools.AppendElement(cmtNode, "Item")
            XmlTools.AppendValue(itemNode, "OwnerShapeKey", cc.OwnerShape.Key.ToString)
            For Each cs As SdoTextShape In cc.CommentShapes
                Dim csNode As Xml.XmlElement = XmlTools.AppendElement(itemNode, "Comment")
                XmlTools.AppendValue(csNode, "ShapeKey", cs.Key.ToString)
            Next
        Next


        Dim legendsNode As Xml.XmlElement = XmlTools.AppendElement(parent, "Legends")
        For Each legendItem In Me.Legends
            Dim legendNode As Xml.XmlElement = XmlTools.AppendElement(legendsNode, "Legend")
            Dim xmlgshape As Xml.XmlElement = XmlTools.AppendElement(legendNode, "GroupShape")
            legendItem.GroupShape.AppendXml(xmlgshape)
            ' FontHeight goes on the legend element as an attribute. The group's z-order is stored
            ' on that same element, which is where LoadXml reads it back.
            legendNode.SetAttribute("FontHeight", legendItem.FontHeight)
            Me.AddZOrderForXml(legendItem.GroupShape, legendNode)

            Dim xmlshapes As Xml.XmlElement = XmlTools.AppendElement(legendNode, "Shapes")

            For Each shape In legendItem.Shapes
                Dim xmlShape As Xml.XmlElement = XmlTools.AppendElement(xmlshapes, "Item")
                shape.AppendXml(xmlShape)
                ' Row and Col are written only for shapes whose Tag is a LegendCell; on load, both
                ' must parse for the cell to be restored.
                If shape.Tag IsNot Nothing AndAlso TypeOf shape.Tag Is LegendCell Then
                    Dim cell = DirectCast(shape.Tag, LegendCell)
                    xmlShape.SetAttribute("Row", cell.Row)
                    xmlShape.SetAttribute("Col", cell.Col)
                End If
            Next
        Next


        XmlTools.AppendValue(parent, "BackImagePath", Me.BackImagePath)
        XmlTools.AppendValue(parent, "BackImageLocationX", Me.BackImageLocation.X.ToString)
        XmlTools.AppendValue(parent, "BackImageLocationY", Me.BackImageLocation.Y.ToString)
        XmlTools.AppendValue(parent, "BackImageScale", Me.BackImageScale.ToString)
    End Sub
    ''' <summary>
    ''' Writes ZOrderPos only for shapes present in ShapeZOrders. For example, a shape that was not
    ''' on the page during SaveZOrders gets no value, and LoadXml then leaves it out of the map.
    ''' </summary>
    Private Sub AddZOrderForXml(ByVal sp As SdoShape, ByVal itemNode As Xml.XmlElement)
        If Me.ShapeZOrders.ContainsKey(sp) Then
            Dim zOrderPos As Integer = Me.ShapeZOrders(sp)
            XmlTools.AppendValue(itemNode, "ZOrderPos", zOrderPos.ToString)
        End If
    End Sub
    ''' <summary>
    ''' -1 marks an unknown position, as set by AddSysShapeZOrder when the group shape is not on the
    ''' page; nothing is written in that case.
    ''' </summary>
    Private Sub AddSysZOrderForXml(ByVal sys As SysItem, ByVal itemNode As Xml.XmlElement)
        If sys.ZOrder <> -1 Then
            XmlTools.AppendValue(itemNode, "ZOrderPos", sys.ZOrder.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds ShapeZOrders from the positions the given page reports for the shapes in the lists,
    ''' and stamps each SysItem with the position of its group shape. Shapes the page does not
    ''' contain get no entry. Passing Nothing returns early with the map empty, so every SysItem
    ''' keeps its previous ZOrder.
    ''' </summary>
    Public Sub SaveZOrders(ByVal sdoPage As SdoPage)
        Me.ShapeZOrders.Clear()
        If sdoPage Is Nothing Then Return

        '機器
        For Each ctrlItem As CtrlItem In Me.Controllers
            Me.AddShapeZOrder(sdoPage, ctrlItem.Shape)
        Next

        ' System items are looked up on the page by GroupShapeKey rather than by object, and their
        ' position goes into the item's own ZOrder instead of the map.
        For Each sys As SysItem In Me.SysItems
            Me.AddSysShapeZOrder(sdoPage, sys)
        Next
        '結線
        For Each sp As SdoPolylineShape In Me.Rs485Shapes
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoPolylineShape In Me.UhShapes
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoPolylineShape In Me.UVShapes
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoPolylineShape In Me.ABShapes
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoPolylineShape In Me.PipeShapes
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        '装飾
        For Each sp As SdoPolylineShape In Me.UVDecoShapes
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoPolylineShape In Me.ABDecoShapes
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoPolylineShape In Me.UHDecoShapes
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoPolylineShape In Me.UserDecoShapes
            Me.AddShapeZOrder(sdoPage, sp)
        Next


        For Each sp As SdoShape In Me.Lines
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoShape In Me.Curves
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoShape In Me.Squares
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoShape In Me.Circles
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoShape In Me.Rounds
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoShape In Me.Texts
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        For Each sp As SdoShape In Me.Images
            Me.AddShapeZOrder(sdoPage, sp)
        Next

        ' Only the legend's group shape gets a position; the legend's member shapes are not
        ' recorded.
        For Each lg In Me.Legends
            Me.AddShapeZOrder(sdoPage, lg.GroupShape)
        Next

    End Sub
    ''' <summary>
    ''' Returns the page's z-order position, or -1 when the page is Nothing or does not contain the
    ''' shape; SaveZOrders ignores the return value.
    ''' </summary>
    Private Function AddShapeZOrder(ByVal sdoPage As SdoPage, ByVal sp As SdoShape) As Integer
        Dim zOrder As Integer = -1
        If sdoPage IsNot Nothing AndAlso sdoPage.Shapes.Contains(sp) Then
            zOrder = sdoPage.Shapes.GetZOrderPosition(sp)
            Me.ShapeZOrders.Add(sp, zOrder)
        End If
        Return zOrder
    End Function
    ''' <summary>
    ''' Always overwrites sys.ZOrder. A system item whose group shape is no longer on the page is
    ''' reset to -1, and AddSysZOrderForXml then writes nothing for it.
    ''' </summary>
    Private Function AddSysShapeZOrder(ByVal sdoPage As SdoPage, ByRef sys As SysItem) As Integer
        Dim zOrder As Integer = -1
        If sdoPage IsNot Nothing AndAlso sdoPage.Shapes.Contains(sys.GroupShapeKey) Then
            Dim sp As SdoShape = sdoPage.Shapes(sys.GroupShapeKey)
            zOrder = sdoPage.Shapes.GetZOrderPosition(sp)
        End If
        sys.ZOrder = zOrder
        Return zOrder
    End Function

    ''' <summary>
    ''' Takes the first ImageItem whose shape list holds this shape; if a shape sat in two items,
    ''' only the first one's key and extension would be saved.
    ''' </summary>
    Private Sub AddImageInfoForXml(ByVal sp As SdoShape, ByVal itemNode As Xml.XmlElement)
        Dim imageItem = Me.ImageItems.FirstOrDefault(Function(i) i.Shapes.Contains(sp))
        If imageItem IsNot Nothing Then
            XmlTools.AppendValue(itemNode, "ImageKey", imageItem.ImegeKey)
            XmlTools.AppendValue(itemNode, "Extension", imageItem.Extension)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the diagram from an element written by AppendXml. Shapes are created in LocalShapes
    ''' from their stored XML, and ZOrderPos values go into ShapeZOrders. Order matters: Texts and
    ''' Images fill Tdict, and Controllers fill Cdict, before CtrlComments is read, because comments
    ''' are resolved through those keys. Only ShapeZOrders, SysItems and ImageItems are cleared
    ''' here; loading into a diagram that already holds shapes appends to its other lists.
    ''' </summary>
    Public Sub LoadXml(ByVal parent As Xml.XmlElement, ByVal doc As Document)
        Me.ShapeZOrders.Clear()
        Me.Key = ConvertValue.ToInt(XmlTools.GetValue(parent, "Key"))
        Me.TabName = XmlTools.GetValue(parent, "TabName")
        Me.BlockCountX = ConvertValue.ToInt(XmlTools.GetValue(parent, "BlockCountX"))
        Me.BlockCountY = ConvertValue.ToInt(XmlTools.GetValue(parent, "BlockCountY"))
        Dim fHeight As Single = 10
        ' When the value is missing or does not parse, TryParse fails and FontHeight keeps its
        ' current value.
        If Single.TryParse(XmlTools.GetValue(parent, "FontHeight"), fHeight) Then Me.FontHeight = fHeight
        ' Without the attribute, the current orientation is kept.
        If parent.HasAttribute("Orientation") Then
            Dim pGrientationNum As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "Orientation"))
            Me.Orientation = CType(pGrientationNum, SdoPaperOrientations)
        End If

        Me.SysItems.Clear()
        ' Each child becomes a new SysItem. GroupPin is set only when both PointX and PointY
        ' parse, and FloorKey and ZOrder only when they parse; otherwise they keep the values a
        ' new SysItem starts with.
        If parent("SysItems") IsNot Nothing Then
            For Each sysItemNode As Xml.XmlElement In parent("SysItems").ChildNodes
                Dim sysitem As New SysItem
                sysitem.TubingSystemKey = ConvertValue.ToInt(XmlTools.GetValue(sysItemNode, "TubingSystemKey"))
                sysitem.VentilatorKey = ConvertValue.ToInt(XmlTools.GetValue(sysItemNode, "VentilatorKey"))
                sysitem.VentilatorThumKey = XmlTools.GetValue(sysItemNode, "VentilatorThumKey")
                sysitem.OutType = ConvertValue.ToInt(XmlTools.GetValue(sysItemNode, "OutType"))
                Dim x As Double = 0.0#
                Dim y As Double = 0.0#
                If Double.TryParse(XmlTools.GetValue(sysItemNode, "PointX"), x) AndAlso Double.TryParse(XmlTools.GetValue(sysItemNode, "PointY"), y) Then
                    sysitem.GroupPin = New SdoPoint(x, y)
                End If
                Dim floorKey As Integer = -1
                If Integer.TryParse(XmlTools.GetValue(sysItemNode, "FloorKey"), floorKey) Then sysitem.FloorKey = floorKey
                Dim ZOrder As Integer = -1
                If Integer.TryParse(XmlTools.GetValue(sysItemNode, "ZOrderPos"), ZOrder) Then sysitem.ZOrder = ZOrder
                Me.SysItems.Add(sysitem)
            Next

        End If

        ' Cdict maps controller shape keys to shapes, and Tdict maps text and image shape keys to
        ' shapes; both feed the comment resolution below. A key repeated across Texts and Images
        ' would make Tdict.Add throw.
        Dim Cdict As New Dictionary(Of Integer, SdoShape)
        Dim Tdict As New Dictionary(Of Integer, SdoShape)

        ' ImageItems is emptied before the Images section, where LoadImageItem registers the
        ' groups again.
        Me.ImageItems.Clear()
        If parent("Lines") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Lines").ChildNodes
                Dim sp As SdoShape = Nothing

                ' LocalShapes.Add builds the shape from the element; a Nothing result skips the
                ' element, so it is neither listed nor given a z-order.
                sp = Me.LocalShapes.Add(shapeNode, Nothing)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.User_Line
                    Me.Lines.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        If parent("Curves") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Curves").ChildNodes
                Dim sp As SdoShape = Nothing

                sp = Me.LocalShapes.Add(shapeNode, Nothing)
                If sp IsNot Nothing Then
                    Me.Curves.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        If parent("Squares") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Squares").ChildNodes
                Dim sp As SdoShape = Nothing

                sp = Me.LocalShapes.Add(shapeNode, Nothing)
                If sp IsNot Nothing Then
                    Me.Squares.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        If parent("Circles") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Circles").ChildNodes
                Dim sp As SdoShape = Nothing

                sp = Me.LocalShapes.Add(shapeNode, Nothing)
                If sp IsNot Nothing Then
                    Me.Circles.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        If parent("Rounds") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Rounds").ChildNodes
                Dim sp As SdoShape = Nothing

                sp = Me.LocalShapes.Add(shapeNode, Nothing)
                If sp IsNot Nothing Then
                    Me.Rounds.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If


        If parent("Texts") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Texts").ChildNodes
                Dim sp As SdoTextShape = Nothing
                ' TryCast drops elements that do not yield a text shape instead of throwing.
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoTextShape)
                If sp IsNot Nothing Then
                    Me.Texts.Add(sp)
                    Tdict.Add(sp.Key, sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If


        If parent("Images") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Images").ChildNodes
                Dim sp As SdoImageShape = Nothing
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoImageShape)
                ' LoadImageItem runs before the null check and returns at once for Nothing. For a
                ' real image shape, it sets Tag and may register an ImageItem before the shape is
                ' listed.
                Me.LoadImageItem(sp, shapeNode, doc)
                If sp IsNot Nothing Then
                    Me.Images.Add(sp)
                    Tdict.Add(sp.Key, sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        'RS485
        If parent("RS485") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("RS485").ChildNodes
                Dim sp As SdoPolylineShape = Nothing
                ' Wire and decoration polylines are tagged with their kind here because the kind
                ' is stored only as the element name.
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoPolylineShape)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.RS485
                    Me.Rs485Shapes.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        'UH
        If parent("Uh") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Uh").ChildNodes
                Dim sp As SdoPolylineShape = Nothing
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoPolylineShape)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.Uh
                    Me.UhShapes.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        'Uv
        If parent("Uv") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Uv").ChildNodes
                Dim sp As SdoPolylineShape = Nothing
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoPolylineShape)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.Uv
                    Me.UVShapes.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        'AB
        If parent("ab") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("ab").ChildNodes
                Dim sp As SdoPolylineShape = Nothing
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoPolylineShape)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.AB
                    Me.ABShapes.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        'Pipe
        If parent("Pipe") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("Pipe").ChildNodes
                Dim sp As SdoPolylineShape = Nothing
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoPolylineShape)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.Pipe
                    Me.PipeShapes.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        'UV-Deco
        If parent("UvDeco") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("UvDeco").ChildNodes
                Dim sp As SdoPolylineShape = Nothing
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoPolylineShape)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.Uv_Deco
                    Me.UVDecoShapes.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        'AB-Deco
        If parent("AbDeco") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("AbDeco").ChildNodes
                Dim sp As SdoPolylineShape = Nothing
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoPolylineShape)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.AB_Deco
                    Me.ABDecoShapes.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        'UH-Deco
        If parent("UhDeco") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("UhDeco").ChildNodes
                Dim sp As SdoPolylineShape = Nothing
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoPolylineShape)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.Uh_Deco
                    Me.UHDecoShapes.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If


        'User-Deco
        If parent("UserDeco") IsNot Nothing Then
            For Each shapeNode As Xml.XmlElement In parent("UserDeco").ChildNodes
                Dim sp As SdoPolylineShape = Nothing
                sp = TryCast(Me.LocalShapes.Add(shapeNode, Nothing), SdoPolylineShape)
                If sp IsNot Nothing Then
                    sp.Tag = GlobalModule.WireKinds.User_Deco
                    Me.UserDecoShapes.Add(sp)
                    Me.LoadZOrderFromXml(sp, shapeNode)
                End If
            Next
        End If

        '  機器

        If parent("Controllers") IsNot Nothing Then
            For Each ctrlNode As Xml.XmlElement In parent("Controllers").ChildNodes
                Dim ctrlKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(ctrlNode, "ControllerKey"))
                ' A controller is skipped when its key is not in CentralControllers or its Shape
                ' element is missing. Comments pointing at it are then dropped too, since their
                ' owner key never reaches Cdict. The stored shape must be an image shape because
                ' DirectCast is used.
                If FixedDatas.CentralControllers.Contains(ctrlKey) AndAlso ctrlNode("Shape") IsNot Nothing Then
                    Dim ci As New CtrlItem
                    ci.Controller = FixedDatas.CentralControllers.Item(ctrlKey)
                    ci.Shape = DirectCast(Me.LocalShapes.Add(ctrlNode("Shape"), Nothing), SdoImageShape)
                    ' The controller picture is not taken from the XML but fetched again from the
                    ' document's ImageManager by the controller's ImageName, and the shape's Tag
                    ' is set to the controller.
                    Dim img As Image = doc.ImageManager.GetImage(ci.Controller.ImageName)
                    ci.Shape.Image = img
                    ci.Shape.Tag = ci.Controller
                    Me.Controllers.Add(ci)
                    Cdict.Add(ci.Shape.Key, ci.Shape)
                    Me.LoadZOrderFromXml(ci.Shape, ctrlNode)
                End If
            Next
        End If

        '機器コメントを読込
        If parent("CtrlComments") IsNot Nothing Then
            For Each commentNode As Xml.XmlElement In parent("CtrlComments").ChildNodes
                Dim ownerKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(commentNode, "OwnerShapeKey"))
                ' A comment is kept only if its owner is a loaded controller and at least one
                ' referenced key resolves in Tdict. For example, keys 5 and 9 with only 5 loaded
                ' give a comment holding one text.
                If Cdict.ContainsKey(ownerKey) Then
                    Dim cc As New InstDiagComment
                    cc.OwnerShape = Cdict.Item(ownerKey)
                    cc.CommentShapes = New List(Of SdoTextShape)
                    For Each cn As Xml.XmlElement In commentNode.ChildNodes
                        Dim key As Integer = ConvertValue.ToInt(XmlTools.GetValue(cn, "ShapeKey"))
                        If Tdict.ContainsKey(key) Then
                            cc.CommentShapes.Add(DirectCast(Tdict.Item(key), SdoTextShape))
                        End If
                    Next
                    If cc.CommentShapes.Any Then Me.CtrlComments.Add(cc)
                End If
            Next
        End If

        Dim legendSp As New Dictionary(Of Integer, SdoShape)
        If parent("Legends") IsNot Nothing Then
            ' Each legend needs a group shape that LocalShapes can build and that casts to
            ' SdoGroupShape. Its member shapes are rebuilt separately from the Shapes element,
            ' which must be present for the loop below.
            For Each legend As Xml.XmlElement In parent("Legends").ChildNodes
                Dim gsp As Xml.XmlElement = legend("GroupShape")
                Dim gshape As SdoShape = Me.LocalShapes.Add(gsp, Nothing)
                If gshape Is Nothing Then Continue For

                Dim item As New LegendItem With {.GroupShape = DirectCast(gshape, SdoGroupShape)}
                ' A blank or missing attribute leaves the font height that a new LegendItem starts
                ' with.
                If Not String.IsNullOrWhiteSpace(legend.GetAttribute("FontHeight")) Then
                    item.FontHeight = legend.GetAttribute("FontHeight")
                End If

                item.Shapes = New List(Of SdoShape)
                For Each Shape As Xml.XmlElement In legend("Shapes").ChildNodes
                    Dim shp As SdoShape = Me.LocalShapes.Add(Shape, Nothing)
                    If shp IsNot Nothing Then
                        Dim row As Integer = 0, col As Integer = 0
                        If Int32.TryParse(Shape.GetAttribute("Row"), row) AndAlso Int32.TryParse(Shape.GetAttribute("Col"), col) Then shp.Tag = New LegendCell(row, col)

                        item.Shapes.Add(shp)
                    End If
                Next
                ' The z-order is read from the legend element itself, where AppendXml put it. It
                ' is added before the emptiness check, so a legend discarded for having no member
                ' shapes still leaves its group's entry in ShapeZOrders.
                Me.LoadZOrderFromXml(gshape, legend)
                If item.Shapes.Any Then Me.Legends.Add(item)
            Next
        End If

        ' Background values are read without presence checks, so their defaults, such as scale
        ' 100, are replaced by whatever ConvertValue.ToInt yields for the stored text.
        Me.BackImagePath = XmlTools.GetValue(parent, "BackImagePath")
        Dim xxx As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "BackImageLocationX"))
        Dim yyy As Integer = ConvertValue.ToInt(XmlTools.GetValue(parent, "BackImageLocationY"))
        Me.BackImageLocation = New System.Drawing.Point(xxx, yyy)
        Me.BackImageScale = ConvertValue.ToInt(XmlTools.GetValue(parent, "BackImageScale"))

    End Sub
    ''' <summary>
    ''' Adds an entry only when ZOrderPos is present and not -1, so a stored -1 reads the same as no
    ''' position.
    ''' </summary>
    Private Sub LoadZOrderFromXml(ByVal sp As SdoShape, ByVal itemNode As Xml.XmlElement)
        If XmlTools.ContainsAttribute(itemNode, "ZOrderPos") Then
            Dim zOrder As Integer = ConvertValue.ToInt(XmlTools.GetValue(itemNode, "ZOrderPos"))
            If zOrder <> -1 Then
                Me.ShapeZOrders.Add(sp, zOrder)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resolves an image shape's source in two steps. First, a positive ImageKey with a non-blank
    ''' Extension names a file in the document's temporary image folder; if that file exists, it
    ''' becomes the shape's Tag, the shape joins the matching ImageItem, and the document's key
    ''' counter is advanced with the key. Otherwise the stored ImagePath is used. When neither step
    ''' resolves, the method returns without changing Tag or ImageItems.
    ''' </summary>
    Private Sub LoadImageItem(ByVal sp As SdoImageShape, ByVal itemNode As Xml.XmlElement, ByVal doc As Document)
        If sp Is Nothing Then Return

        Dim imageKey As Integer = ConvertValue.ToInt(XmlTools.GetValue(itemNode, "ImageKey"))
        Dim extension As String = XmlTools.GetValue(itemNode, "Extension")
        ' For example, ImageKey 0 or an empty Extension skips this branch, as does a key whose
        ' file is missing from the temporary folder.
        If imageKey > 0 AndAlso Not String.IsNullOrWhiteSpace(extension) Then
            Dim imageItem As New ImageItem(imageKey, extension)
            Dim fileName As String = System.IO.Path.Combine(doc.InstDiaglams.ImageTemporary.FullPath, imageItem.ImageName)
            If System.IO.File.Exists(fileName) Then
                sp.Tag = fileName
                Me.AddImageItem(sp, imageKey, extension)
                doc.InstDiaglams.CountupImageKey(imageKey)
                Return
            End If
        End If

        Dim imagePath As String = XmlTools.GetValue(itemNode, "ImagePath")

        ' On a match with the lower-cased literal, the image from ImageManager is set on the
        ' shape. Its name is put on both the image's Tag and the shape's Tag, so AppendXml writes
        ' the same name back as ImagePath.
        If imagePath = "tc_branch_Right".ToLower Then
            Dim img As Image = doc.ImageManager.GetImage(imagePath)
            If img IsNot Nothing Then
                img.Tag = imagePath
                sp.Image = img
                sp.Tag = imagePath
                Return
            End If
        Else

            Dim fullImagePath As String = doc.ImageManager.GetImageTemplatePath(imagePath)

            If Not String.IsNullOrWhiteSpace(fullImagePath) Then
                ' Template images are registered with key -1. AppendXml then writes ImageKey -1
                ' for them, and the next load comes back to this ImagePath branch rather than the
                ' temporary-folder one.
                Me.ImageItems.Add(New ImageItem(sp, -1, System.IO.Path.GetExtension(fullImagePath)))
                sp.Tag = fullImagePath
                Return
            End If

        End If
    End Sub

    ''' <summary>
    ''' Replaces this diagram's content with copies of another diagram's. Each copy is created by
    ''' the page's Add method from the source's geometry and layer, then filled by that shape's
    ''' Import. ImportItemZOrder carries the source's recorded z-order over to each copy.
    ''' </summary>
    Public Sub Import(ByVal item As InstrumentDiagram)
        Me.TabName = item.TabName
        Me.BlockCountX = item.BlockCountX
        Me.BlockCountY = item.BlockCountY
        Me.BackImagePath = item.BackImagePath
        Me.BackImageLocation = item.BackImageLocation
        Me.BackImageScale = item.BackImageScale
        Me.FontHeight = item.FontHeight
        Me.Orientation = item.Orientation
        Me._loadNodeBak = item._loadNodeBak

        ' Old-to-new shape maps, used after copying to rebuild CtrlComments against the new
        ' controller and text shapes.
        Dim ctrlShapes As New Dictionary(Of SdoShape, SdoShape)
        Dim cmtShapes As New Dictionary(Of SdoShape, SdoShape)

        Me.ShapeZOrders.Clear()

        '機器
        Me.Controllers.Clear()
        For Each ctrlItem As CtrlItem In item.Controllers
            Dim adItem As New CtrlItem
            If ctrlItem.Controller IsNot Nothing Then
                ' The controller is looked up again by key in CentralControllers rather than taken
                ' from the source item.
                adItem.Controller = FixedDatas.CentralControllers.Item(ctrlItem.Controller.Key)
            End If
            ' Without a page, the new item has no shape, and its ctrlShapes entry maps the source
            ' shape to Nothing.
            If Me.SdoPage IsNot Nothing AndAlso ctrlItem.Shape IsNot Nothing Then
                adItem.Shape = Me.SdoPage.Shapes.AddImage(ctrlItem.Shape.Pin, ctrlItem.Shape.Image, ctrlItem.Shape.LayerKey)
                adItem.Shape.Import(ctrlItem.Shape)
                adItem.Shape.Refresh()

                Me.ImportItemZOrder(item.ShapeZOrders, ctrlItem.Shape, adItem.Shape)
            End If
            Me.Controllers.Add(adItem)
            ctrlShapes.Add(ctrlItem.Shape, adItem.Shape)
        Next

        Me.SysItems.Clear()
        For Each sysItem In item.SysItems
            Dim adItem As New SysItem
            adItem.Import(sysItem)
            Me.SysItems.Add(adItem)
        Next
        '結線
        Dim adSp As SdoPolylineShape

        ' The lists below are cleared and refilled only when a page exists; with no page they keep
        ' their current contents.
        If Me.SdoPage IsNot Nothing Then

            Me.Rs485Shapes.Clear()

            For Each sp As SdoPolylineShape In item.Rs485Shapes
                ' Each wire and decoration copy is created as a right-angle polyline on the
                ' source's layer, then takes the rest of its data from the source through Import.
                adSp = Me.SdoPage.Shapes.AddRightAnglePolylineShape(sp.LayerKey)
                adSp.Import(sp)
                Me.Rs485Shapes.Add(adSp)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSp)
            Next

            Me.UhShapes.Clear()
            For Each sp As SdoPolylineShape In item.UhShapes
                adSp = Me.SdoPage.Shapes.AddRightAnglePolylineShape(sp.LayerKey)
                adSp.Import(sp)
                Me.UhShapes.Add(adSp)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSp)
            Next

            Me.UVShapes.Clear()
            For Each sp As SdoPolylineShape In item.UVShapes
                adSp = Me.SdoPage.Shapes.AddRightAnglePolylineShape(sp.LayerKey)
                adSp.Import(sp)
                Me.UVShapes.Add(adSp)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSp)
            Next

            Me.ABShapes.Clear()
            For Each sp As SdoPolylineShape In item.ABShapes
                adSp = Me.SdoPage.Shapes.AddRightAnglePolylineShape(sp.LayerKey)
                adSp.Import(sp)
                Me.ABShapes.Add(adSp)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSp)
            Next

            'pipe
            Me.PipeShapes.Clear()
            For Each sp As SdoPolylineShape In item.PipeShapes
                adSp = Me.SdoPage.Shapes.AddRightAnglePolylineShape(sp.LayerKey)
                adSp.Import(sp)
                Me.PipeShapes.Add(adSp)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSp)
            Next


            '装飾
            Me.UVDecoShapes.Clear()
            For Each sp As SdoPolylineShape In item.UVDecoShapes
                adSp = Me.SdoPage.Shapes.AddRightAnglePolylineShape(sp.LayerKey)
                adSp.Import(sp)
                Me.UVDecoShapes.Add(adSp)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSp)
            Next

            Me.ABDecoShapes.Clear()
            For Each sp As SdoPolylineShape In item.ABDecoShapes
                adSp = Me.SdoPage.Shapes.AddRightAnglePolylineShape(sp.LayerKey)
                adSp.Import(sp)
                Me.ABDecoShapes.Add(adSp)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSp)
            Next

            Me.UHDecoShapes.Clear()
            For Each sp As SdoPolylineShape In item.UHDecoShapes
                adSp = Me.SdoPage.Shapes.AddRightAnglePolylineShape(sp.LayerKey)
                adSp.Import(sp)
                Me.UHDecoShapes.Add(adSp)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSp)
            Next


            Me.UserDecoShapes.Clear()
            For Each sp As SdoPolylineShape In item.UserDecoShapes
                adSp = Me.SdoPage.Shapes.AddRightAnglePolylineShape(sp.LayerKey)
                adSp.Import(sp)
                Me.UserDecoShapes.Add(adSp)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSp)
            Next

            Dim adSdoLine As SdoLineShape

            Me.Lines.Clear()
            For Each sp As SdoLineShape In item.Lines
                ' The new line is seeded with the source's first and last vertex, and Import then
                ' copies the remaining data.
                adSdoLine = Me.SdoPage.Shapes.AddLine(sp.Vertexes.Item(0), sp.Vertexes.Item(sp.Vertexes.Count - 1), sp.LayerKey)
                adSdoLine.Import(sp)
                Me.Lines.Add(adSdoLine)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSdoLine)
            Next

            'Curves
            Me.Curves.Clear()
            For Each sp As SdoArcShape In item.Curves
                Dim adArc As SdoArcShape = Me.SdoPage.Shapes.AddArc(sp.Center, sp.Radius, sp.StartAngle, sp.EndAngle, sp.LayerKey)

                adArc.Import(sp)
                Me.Curves.Add(adArc)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adArc)
            Next

            'Squares
            Me.Squares.Clear()
            For Each sp As SdoRectangleShape In item.Squares
                Dim adSquare As SdoRectangleShape = Me.SdoPage.Shapes.AddRectangle(sp.RectRegion.X1, sp.RectRegion.Y1, sp.RectRegion.X2, sp.RectRegion.Y2, sp.LayerKey)
                adSquare.Import(sp)
                Me.Squares.Add(adSquare)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adSquare)
            Next

            'Circles
            Me.Circles.Clear()
            For Each sp As SdoCircleShape In item.Circles
                Dim adCircle As SdoCircleShape = Me.SdoPage.Shapes.AddCircle(sp.Center, sp.Radius, sp.LayerKey)
                adCircle.Import(sp)
                Me.Circles.Add(adCircle)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adCircle)
            Next

            Rounds.Clear()
            For Each sp As SdoEllipseShape In item.Rounds
                Dim adRound As SdoEllipseShape = Me.SdoPage.Shapes.AddEllipse(sp.RectRegion.X1, sp.RectRegion.Y1, sp.RectRegion.X2, sp.RectRegion.Y2, sp.LayerKey)
                adRound.Import(sp)
                Me.Rounds.Add(adRound)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adRound)
            Next

            Me.Texts.Clear()
            For Each sp As SdoTextShape In item.Texts
                Dim adText As SdoTextShape = Me.SdoPage.Shapes.AddText(sp.Pin, sp.Text, sp.LayerKey)
                adText.Import(sp)
                Me.Texts.Add(adText)
                cmtShapes.Add(sp, adText)
                Me.ImportItemZOrder(item.ShapeZOrders, sp, adText)
            Next

            Me.ImageItems.Clear()
            Me.Images.Clear()
            For Each sp As SdoImageShape In item.Images
                Dim oldShape As SdoImageShape = sp
                Dim adImage As SdoImageShape
                ' When the source has no image, AddImage is given a 1x1 bitmap that is disposed
                ' right after. The copy's Image is then cleared so it matches the source.
                If oldShape.Image Is Nothing Then
                    Dim oldImg As New Bitmap(1, 1)
                    adImage = Me.SdoPage.Shapes.AddImage(oldShape.Pin, oldImg, oldShape.LayerKey)
                    oldImg.Dispose()
                    adImage.Image = Nothing
                Else
                    adImage = Me.SdoPage.Shapes.AddImage(oldShape.Pin, oldShape.Image, oldShape.LayerKey)
                End If


                adImage.Import(sp)

                Me.Images.Add(adImage)
                ' Only image-less shapes, the ones backed by a file through ImageItems, are
                ' re-registered with the source item's key and extension, so copies that share a
                ' key end up in one ImageItem.
                If oldShape.Image Is Nothing Then
                    Dim imageItem = item.ImageItems.FirstOrDefault(Function(i) i.Shapes.Contains(sp))
                    If imageItem IsNot Nothing Then
                        AddImageItem(adImage, imageItem.ImegeKey, imageItem.Extension)
                    End If
                End If

                Me.ImportItemZOrder(item.ShapeZOrders, sp, adImage)
            Next

        End If

        '機器コメント
        Me.CtrlComments.Clear()
        ' A comment is copied only if its owner controller was copied and at least one of its text
        ' shapes was, the same rule LoadXml applies.
        For Each cc As InstDiagComment In item.CtrlComments
            If ctrlShapes.ContainsKey(cc.OwnerShape) Then
                'ownerをセット
                Dim adCmt As New InstDiagComment
                adCmt.OwnerShape = ctrlShapes.Item(cc.OwnerShape)
                adCmt.CommentShapes = New List(Of SdoTextShape)
                For Each cs As SdoTextShape In cc.CommentShapes
                    If cmtShapes.ContainsKey(cs) Then
                        'コメントをセット
                        adCmt.CommentShapes.Add(DirectCast(cmtShapes.Item(cs), SdoTextShape))
                    End If
                Next
                If adCmt.CommentShapes.Any Then Me.CtrlComments.Add(adCmt)
            End If
        Next

        ' Legends are rebuilt only with a page. Only text and rectangle members are copied, any
        ' other member type is left out, and a legend with no copied member is dropped.
        If Me.SdoPage IsNot Nothing Then
        Me.Legends.Clear()
        For Each legendItem In item.Legends
            Dim item2 = New LegendItem

            Dim adShapeList As New SdoShapeList
            Dim fh As Single = 0.0
            item2.Shapes = New List(Of SdoShape)
            For Each sp In legendItem.Shapes
                If TypeOf sp Is SdoTextShape Then
                    Dim sdoText As SdoTextShape = DirectCast(sp, SdoTextShape)
                    Dim adText As SdoTextShape = Me.SdoPage.Shapes.AddText(sdoText.Pin, sdoText.Text, sdoText.LayerKey)
                    adText.Import(sdoText)
                    adText.Refresh()
                    adShapeList.Add(adText)
                    item2.Shapes.Add(adText)
                    If fh = 0 Then fh = adText.TextFontHeight
                ElseIf TypeOf sp Is SdoRectangleShape Then
                    Dim sdoRect As SdoRectangleShape = DirectCast(sp, SdoRectangleShape)
                    Dim adRect As SdoRectangleShape = Me.SdoPage.Shapes.AddRectangle(sdoRect.RectRegion.X1, sdoRect.RectRegion.Y1, sdoRect.RectRegion.X2, sdoRect.RectRegion.Y2, sdoRect.LayerKey)
                    adRect.Import(sdoRect)
                    adRect.Refresh()
                    adShapeList.Add(adRect)
                    item2.Shapes.Add(adRect)
                End If
            Next
            If item2.Shapes.Any Then
                '凡例要素が１つ以上の時のみ追加

                item2.GroupShape = Me.SdoPage.Shapes.AddGroup(adShapeList, -1)
                ' The group is created with layer -1 and then given the source group's pin and
                ' layer; its Tag points to the source LegendItem.
                item2.GroupShape.Pin = legendItem.GroupShape.Pin
                item2.GroupShape.LayerKey = legendItem.GroupShape.LayerKey
                item2.GroupShape.Tag = legendItem
                ' Font height falls back in order: the source legend's value, then the first
                ' copied text's font height, then 20. For example, source 0 with a first text of
                ' height 12 gives 12, and source 0 with no text gives 20.
                If legendItem.FontHeight <> 0 Then
                    item2.FontHeight = legendItem.FontHeight
                ElseIf fh <> 0 Then
                    item2.FontHeight = fh
                Else
                    item2.FontHeight = 20
                End If
                Me.Legends.Add(item2)
                Me.ImportItemZOrder(item.ShapeZOrders, legendItem.GroupShape, item2.GroupShape)
            End If
        Next
        End If
    End Sub
    ''' <summary>
    ''' Copies a position only when the source map has the old shape and the new shape has no entry
    ''' yet, so the first mapping for a copy wins.
    ''' </summary>
    Private Sub ImportItemZOrder(ByVal list As Dictionary(Of SdoShape, Integer), ByVal sp As SdoShape, ByVal adSp As SdoShape)
        If Not Me.ShapeZOrders.ContainsKey(adSp) AndAlso list.ContainsKey(sp) Then Me.ShapeZOrders.Add(adSp, list.Item(sp))
    End Sub


    ''' <summary>
    ''' Shapes with the same image key and extension share one ImageItem. A new pair creates an
    ''' item, and a shape already in the item is not added twice. For example, calls with key 3 and
    ''' ".png" for shapes A and then B give one item holding A and B.
    ''' </summary>
    Public Function AddImageItem(ByVal shape As SdoShape, ByVal imageKey As Integer, ByVal extension As String) As ImageItem
        Dim imageItem = Me.ImageItems.FirstOrDefault(Function(i) i.ImegeKey = imageKey AndAlso i.Extension = extension)
        If imageItem Is Nothing Then
            imageItem = New ImageItem(shape, imageKey, extension)
            Me.ImageItems.Add(imageItem)
        Else
            If Not imageItem.Shapes.Contains(shape) Then imageItem.Shapes.Add(shape)
        End If
        Return imageItem
    End Function
    ''' <summary>
    ''' For a file name ending in "7.png", ImageItem.GetImageKey receives "7" and the extension is
    ''' ".png" with its dot. The extension is then compared exactly against those already stored.
    ''' </summary>
    Public Function AddImageItem(ByVal shape As SdoShape, ByVal fileName As String) As ImageItem
        Dim imageKey As Integer = ImageItem.GetImageKey(System.IO.Path.GetFileNameWithoutExtension(fileName))
        Dim extension As String = System.IO.Path.GetExtension(fileName)
        Return Me.AddImageItem(shape, imageKey, extension)
    End Function
End Class
