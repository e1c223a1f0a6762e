' Models power-switch symbols on a drawing page; each one carries two label texts, a
' separate-power flag and an image shape. PowerSwitches creates the items by key and gives them
' access to the owning tubing system's page. A switch's shape is created either by Import from
' another switch or by LoadXml, and the shape's Tag always points back to the switch. AppendXml
' writes the flag and the shape, and DisposeItems clears shape references before disposing each
' item.
Imports Belnedex.DrawingObjects

<Serializable()> _
Public Class PowerSwitch
    Inherits SpgDocumentCountKeyObjectItemBase(Of PowerSwitches, PowerSwitch)

    Private _shape As SdoImageShape = Nothing
    Private _elbText As String = ""
    Private _switchText As String = ""

    Public Sub New(ByVal ownerCollection As PowerSwitches, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        ' Every new switch starts with these label texts until ELBText or SwitchText is set.
        _elbText = "2P20A/30mA"
        _switchText = "2P30A/f15A"
    End Sub

    Public Overloads Sub Import(ByVal item As PowerSwitch)
        ' The single-argument overload always copies the shape as well.
        Call Import(item, True)
    End Sub


    '''<summary>ELB文字表示</summary>
    Public Property ELBText As String
        Get
            Return _elbText
        End Get
        Set(ByVal value As String)
            _elbText = value
        End Set
    End Property
    '''<summary>スイッチ文字表示</summary>
    Public Property SwitchText As String
        Get
            Return _switchText
        End Get
        Set(ByVal value As String)
            _switchText = value
        End Set
    End Property
    '''<summary>電源（別電源／動力電源）</summary>
    Public Property IsSeparatePower As Boolean = False

    Public Overloads Sub Import(ByVal item As PowerSwitch, ByVal shapeImport As Boolean)
        MyBase.Import(item)

        Me.IsSeparatePower = item.IsSeparatePower
        ' With shapeImport False, only the base data and the flag are copied, and any existing
        ' shape is left as it is.
        If shapeImport = True Then
            If Me._shape Is Nothing Then
                ' A new image shape is created only when none exists, using the source's pin,
                ' image and layer; item.Shape must not be Nothing. The source's shape properties
                ' are then copied into it.
                Me._shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
            End If
            Me._shape.Import(item.Shape)
            Me.Shape.Refresh()
            Me.Shape.Tag = Me
        End If
    End Sub

    '''<summary>シェイプ</summary>
    Public Property Shape As SdoImageShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoImageShape)
            _shape = value
        End Set
    End Property


    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)
        MyBase.LoadXml(parent)
        Me.IsSeparatePower = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsSeparatePower"))

        ' The reference is cleared first so that XML with no Shape element leaves this switch with
        ' no shape.
        Me._shape = Nothing
        If Not parent.Item("Shape") Is Nothing Then
            Me._shape = CType(Me._ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), SdoImageShape)
            ' The image is always reassigned from the image manager under a fixed name rather than
            ' read from the XML.
            Me._shape.Image = Me._ownerCollection.Document.ImageManager.GetImage("power_switch")
            Me._shape.Tag = Me
        End If
    End Sub
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)
        XmlTools.AppendValue(parent, "IsSeparatePower", Me.IsSeparatePower.ToString())
        ' The Shape element is optional, matching the check in LoadXml.
        If Not Me._shape Is Nothing Then
            Dim element As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
            Me._shape.AppendXml(element)
        End If
    End Sub

End Class


<Serializable()> _
Public Class PowerSwitches
    Inherits SpgDocumentCountKeyCollectionBase(Of PowerSwitches, PowerSwitch)

    ''' <summary>
    ''' NonSerialized keeps the back-reference out of binary serialization; it is set only in the
    ''' constructor.
    ''' </summary>
    <NonSerialized()> _
    Private _ts As TubingSystem = Nothing


    Public Sub New(ByVal document As Document, ByVal ts As TubingSystem)
        MyBase.New(document)
        _objectType = ObjectTypeKeys.ELB
        Me._ts = ts
    End Sub


    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return Me._ts
        End Get
    End Property


    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New PowerSwitch(Me, key)
    End Function

    Public Sub DisposeItems()
        ' Once the collection is disposed, this does nothing; otherwise each shape reference is
        ' cleared before its item is disposed.
        If Me.disposed = False Then
            For Each item As PowerSwitch In Me.items
                item.Shape = Nothing
                item.Dispose()    ' ﾘｽﾄから個別削除されるので必要になる。
            Next
        End If
    End Sub
End Class
