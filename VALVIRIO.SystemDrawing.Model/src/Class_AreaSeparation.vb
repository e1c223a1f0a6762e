''' <summary>
''' Keeps the page-break markers of a tubing system, each an image shape on the system's drawing
''' page that may be tied to a tube. PageBreaks creates each marker with itself as owner and gives
''' it the tubing system whose page and tube list the marker uses. On load, a marker rebuilds its
''' shape from the saved element and picks a vertical or horizontal image from its tube's
''' orientation at the shape's pin. On save, a marker with no tube first looks for the tube whose
''' shape sits at its pin on the refrigerant tubing layer, so that link is written too.
''' </summary>
<System.SerializableAttribute()>
Public Class PageBreak
    Inherits SpgDocumentCountKeyObjectItemBase(Of PageBreaks, PageBreak)
    Private _shape As Belnedex.DrawingObjects.SdoImageShape = Nothing
    Private _ownerTube As Tube = Nothing
    Public Sub New(ByVal ownerCollection As PageBreaks, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
    End Sub
    Public Overrides Sub Import(ByVal item As PageBreak)
        MyBase.Import(item)
        ' An existing shape is reused; only when there is none is a new image shape added to the
        ' page with the source's pin, image and layer, before its other properties are copied from
        ' the source.
        If _shape Is Nothing Then
            _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
        End If
        _shape.Import(item.Shape)
        _shape.Refresh()
        _shape.Tag = Me
    End Sub
    Public Property OwnerTube As Tube
        Get
            Return _ownerTube
        End Get
        Set(ByVal Value As Tube)
            _ownerTube = Value
        End Set
    End Property
    Public Property Shape As Belnedex.DrawingObjects.SdoImageShape
        Get
            Return _shape
        End Get
        Set(ByVal Value As Belnedex.DrawingObjects.SdoImageShape)
            _shape = Value
        End Set
    End Property
    Public ReadOnly Property FloorKey As Integer
        Get
            If _shape Is Nothing Then
                Return 0
            Else
                ' Integer division by 1000 takes the floor from the layer key: a key of 3005 gives
                ' floor 3, and any key below 1000 gives 0, the same result as having no shape.
                Return _shape.LayerKey \ 1000
            End If
        End Get
    End Property
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
        Dim sval As String = XmlTools.GetValue(parent, "OwnerTubeKey")
        ' An empty value means no tube was saved; otherwise the text is converted to a key and
        ' looked up in the tubing system's tubes.
        If sval.Length > 0 Then
            Dim key As Integer = CType(sval, Integer)
            _ownerTube = _ownerCollection.TubingSystem.Tubes.Item(key)
        Else
            _ownerTube = Nothing
        End If
        _shape = Nothing
        If parent.Item("Shape") IsNot Nothing Then
            _shape = DirectCast(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), Belnedex.DrawingObjects.SdoImageShape)
            Dim path As String = "PageBreak_forHorizon"
            ' The horizontal image is the default; with a tube, its IsVertical check at the
            ' shape's pin chooses the vertical image instead. The image is not read from the XML
            ' but fetched by name from the document's image manager.
            If _ownerTube IsNot Nothing Then path = If(_ownerTube.IsVertical(_shape.Pin), "PageBreak_forVertical", "PageBreak_forHorizon")
            _shape.Image = _ownerCollection.Document.ImageManager.GetImage(path)
            _shape.Tag = Me
        End If
    End Sub

    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent) 'Key, LockType
        ' Saving can change _ownerTube: the page is searched at the marker's pin on the
        ' refrigerant tubing layer, and the first tube whose shape is that exact object becomes
        ' the owner.
        If _ownerTube Is Nothing AndAlso _shape IsNot Nothing Then
            Dim ts As TubingSystem = _ownerCollection.TubingSystem
            Dim shd As Belnedex.DrawingObjects.SdoShape = ts.SearchSdoShapeEx(ts.SdoPage, Shape.Pin, GlobalModule.ReservedLayerKeys.RefrigerantTubing, Nothing, Nothing, 1)
            Dim op = From t In ts.Tubes Where (t.Shape Is shd)
            If op.Any() Then _ownerTube = op.First()
        End If
        If OwnerTube IsNot Nothing Then XmlTools.AppendValue(parent, "OwnerTubeKey", OwnerTube.Key.ToString())
        If _shape IsNot Nothing Then
            Dim elmShape As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(elmShape)
        End If
    End Sub


End Class

<System.SerializableAttribute()>
Public Class PageBreaks
    Inherits SpgDocumentCountKeyCollectionBase(Of PageBreaks, PageBreak)
    <System.NonSerialized()>
    Private _ts As TubingSystem = Nothing
    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.PageBreak
        _ts = ts
    End Sub
    Public ReadOnly Property TubingSystem As TubingSystem
        Get
            Return _ts
        End Get
    End Property
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New PageBreak(Me, key)
    End Function
    Public Sub DisposeItems()
        If Me.disposed Then Exit Sub
        For Each item As PageBreak In Me.items
            ' Each marker's shape reference is dropped before the marker is disposed; nothing here
            ' removes the shape from the page.
            item.Shape = Nothing
            item.Dispose()
        Next
    End Sub
End Class
