' Represents a pipe branch on a tubing system's page: its optional fixed master entry, its manual
' and automatic directions, its display order and name, and its image shape. The manual direction
' chooses the image key both when loading and in GetImageKey, with a fixed fallback when a master
' is set but the direction has no image. Import copies state from another branch and can
' optionally copy or create its shape. LoadXml and AppendXml write and read the same element
' names, and loading resolves the master by key from FixedDatas.Branches.
Option Strict On
Imports System.Xml
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

<SerializableAttribute()>
Public Class Branch
    Inherits SpgDocumentCountKeyObjectItemBase(Of Branches, Branch)

    ''' <summary>
    ''' Fixed master entry supplying ModelName; Nothing gives an empty model name.
    ''' </summary>
    Private _master As FixedBranch = Nothing
    Private _shape As SdoImageShape = Nothing
    Private _isConnectOutdoorUnit As Boolean = False

    Private _name As String = ""
    Private _direction As ManualBranchDirectionKeys = ManualBranchDirectionKeys.None
    Private _automaticDirection As AutomaticBranchDirectionKeys = AutomaticBranchDirectionKeys.None
    ''' <summary>
    ''' NonSerialized, so the name label is not carried through serialization.
    ''' </summary>
    <NonSerialized()> _
    Private _nameText As Comment = Nothing
    Private _order As Integer = 0
    Private _IsOuConnect As Boolean
    ''' <summary>
    ''' Builds a branch with no owner collection and key 0, so anything that goes through the owner,
    ''' such as shape creation, IsWithRiser or LoadXml, needs an owned instance.
    ''' </summary>
    Public Sub New()
        MyBase.New(Nothing, 0)
        IsOuConnect = False
    End Sub

    Public Sub New(ByVal ownerCollection As Branches, ByVal key As Integer)
        MyBase.New(ownerCollection, key)

        IsOuConnect = False
    End Sub

    Public Overloads Sub Import(ByVal item As Branch)
        Import(item, True)
    End Sub

    ''' <summary>
    ''' With shapeImport False, or a source without a shape, only the data fields are copied and
    ''' this branch's shape is left as it is. IsConnectOutdoorUnit and NameText are not copied in
    ''' either case.
    ''' </summary>
    Public Overloads Sub Import(ByVal item As Branch, ByVal shapeImport As Boolean)

        MyBase.Import(item)

        _master = item.Master
        _order = item.Order
        _name = item.Name
        _direction = item._direction
        _automaticDirection = item._automaticDirection
        IsOuConnect = item.IsOuConnect

        If shapeImport = True AndAlso Not item.Shape Is Nothing Then
            If _shape Is Nothing Then
                ' A shape is created on the page only when this branch has none, and then it
                ' receives the source shape's state; Tag links it back to this branch.
                _shape = _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
            End If
            _shape.Import(item.Shape)
            _shape.Refresh()
            _shape.Tag = Me
        End If
    End Sub

    Public Property IsConnectOutdoorUnit() As Boolean
        Get
            Return _isConnectOutdoorUnit
        End Get
        Set(ByVal value As Boolean)
            _isConnectOutdoorUnit = value
        End Set
    End Property

    Public Property Master() As FixedBranch
        Get
            Return _master
        End Get
        Set(ByVal value As FixedBranch)
            _master = value
        End Set
    End Property


    Public Property Shape() As SdoImageShape
        Get
            Return _shape
        End Get
        Set(ByVal value As SdoImageShape)
            _shape = value
        End Set
    End Property

    Public Property Order() As Integer
        Get
            Return _order
        End Get
        Set(ByVal value As Integer)
            _order = value
        End Set
    End Property

    Public Property Direction() As ManualBranchDirectionKeys
        Get
            Return _direction
        End Get
        Set(ByVal value As ManualBranchDirectionKeys)
            _direction = value
        End Set
    End Property

    Public Property AutomaticDirection() As AutomaticBranchDirectionKeys
        Get
            Return _automaticDirection
        End Get
        Set(ByVal value As AutomaticBranchDirectionKeys)
            _automaticDirection = value
        End Set
    End Property

    Public Property NameText() As Comment
        Get
            Return _nameText
        End Get
        Set(ByVal value As Comment)
            _nameText = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' Text and Name read and write the same field.
    ''' </summary>
    Public Property Text() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Public Property IsOuConnect() As Boolean
        Get
            Return _IsOuConnect
        End Get
        Set(ByVal value As Boolean)
            _IsOuConnect = value
        End Set
    End Property

    Public ReadOnly Property ModelName() As String
        Get
            If _master IsNot Nothing Then
                Return _master.ModelName
            Else
                Return ""
            End If
        End Get
    End Property


    Public ReadOnly Property FloorKey() As Integer
        Get
            If _shape Is Nothing Then Return 0

            ' The floor is the layer key divided by 1000 with the remainder dropped; layer key
            ' 2010 gives floor 2. A branch with no shape reports floor 0.
            Return _shape.LayerKey \ 1000
        End Get
    End Property


    Public ReadOnly Property IsWithRiser() As Boolean
        Get

            ' Asks the tubing system's risers whether this branch's key is hit.
            Return OwnerCollection.TubingSystem.Risers.IsHitBranch(Key)

        End Get
    End Property

    ''' <summary>
    ''' Returns the incoming tube only when there is exactly one incoming item and it is a Tube; in
    ''' every other case it returns Nothing.
    ''' </summary>
    Public Function GetInTube() As Tube
        Dim tb As Tube = Nothing
        If InItems.Count = 1 AndAlso TypeOf (InItems(0)) Is Tube Then
            tb = CType(InItems(0), Tube)
        End If

        Return tb
    End Function

    ''' <summary>
    ''' True only for the four Tees directions; Triple and None give False.
    ''' </summary>
    Public ReadOnly Property IsTees() As Boolean
        Get
            Dim hit As Boolean = False
            If Direction = ManualBranchDirectionKeys.Tees_Top OrElse
                Direction = ManualBranchDirectionKeys.Tees_Bottom OrElse
                Direction = ManualBranchDirectionKeys.Tees_Left OrElse
                Direction = ManualBranchDirectionKeys.Tees_Right Then
                hit = True
            End If
            Return hit
        End Get
    End Property

    ''' <summary>
    ''' Each Tees direction and Triple has its own image key; any other direction gives "", which
    ''' LoadXml replaces with a fallback when a master is set.
    ''' </summary>
    Public Function GetImageKey() As String
        Dim key As String
        Select Case _direction
            Case ManualBranchDirectionKeys.Tees_Left
                key = "brancht_left"
            Case ManualBranchDirectionKeys.Tees_Top
                key = "brancht_top"
            Case ManualBranchDirectionKeys.Tees_Right
                key = "brancht_right"
            Case ManualBranchDirectionKeys.Tees_Bottom
                key = "brancht_bottom"
            Case ManualBranchDirectionKeys.Triple
                key = "tc_header3_d"
            Case Else
                key = ""
        End Select

        Return key
    End Function

    ' <summary>
    ' XMLオブジェクトの読み込み
    ' </summary>
    ' <param name="parent">親XML要素</param>
    ' <remarks></remarks>
    Public Overrides Sub LoadXml(ByVal parent As System.Xml.XmlElement)

        MyBase.LoadXml(parent)
        ' Order is read only when the text is numeric, so a missing or invalid value leaves the
        ' current order unchanged.
        If TextTools.IsNumberText(XmlTools.GetValue(parent, "Order")) = True Then
            _order = CInt(XmlTools.GetValue(parent, "Order"))
        End If

        ' Directions are stored as integers and cast back; a missing element keeps the current
        ' value.
        Dim temp As String = XmlTools.GetValue(parent, "Direction")
        If temp.Length > 0 Then
            _direction = CType(CInt(temp), ManualBranchDirectionKeys)
        End If
        temp = XmlTools.GetValue(parent, "AutomaticDirection")
        If temp.Length > 0 Then
            _automaticDirection = CType(CInt(temp), AutomaticBranchDirectionKeys)
        End If


        Dim masterKey As String = XmlTools.GetValue(parent, "MasterKey")

        If masterKey.Length > 0 Then
            Dim mkey As Integer = CInt(masterKey)
            ' Keys of 0 or less leave the master unset.
            If mkey > 0 Then
                _master = FixedDatas.Branches(mkey)
            End If
        End If

        _name = XmlTools.GetValue(parent, "Name")


        _shape = Nothing
        If parent.Item("Shape") IsNot Nothing Then
            ' The shape is rebuilt from its XML, and any previous shape reference is dropped
            ' first. For example, direction None with a master set uses "tc_branch_Right", while
            ' None without a master passes "" to the image manager.
            _shape = DirectCast(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing), SdoImageShape)
            Dim imagekey As String = Me.GetImageKey()
            If imagekey = "" AndAlso _master IsNot Nothing Then
                imagekey = "tc_branch_Right"
            End If
            _shape.Image = _ownerCollection.Document.ImageManager.GetImage(imagekey)
            _shape.Tag = Me
        End If

        IsOuConnect = ConvertValue.ToBool(XmlTools.GetValue(parent, "IsOuConnect"))

    End Sub

    ''' <summary>
    ''' XMLオブジェクトへの書き込み
    ''' </summary>
    ''' <param name="parent">親XML要素</param>
    ''' <remarks></remarks>
    Public Overrides Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        MyBase.AppendXml(parent)
        XmlTools.AppendValue(parent, "Order", _order.ToString)
        ' Both directions are written as integers to match the casts in LoadXml.
        XmlTools.AppendValue(parent, "Direction", CInt(_direction).ToString)
        XmlTools.AppendValue(parent, "AutomaticDirection", CInt(_automaticDirection).ToString)

        ' MasterKey is written only when a master is set; LoadXml then leaves the master Nothing.
        If _master IsNot Nothing Then
            XmlTools.AppendValue(parent, "MasterKey", _master.Key.ToString)
        End If

        XmlTools.AppendValue(parent, "Name", Name)


        If Not _shape Is Nothing Then
            Dim childElem As System.Xml.XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(childElem)
        End If
        ' IsOuConnect is written as Boolean text and read back by ConvertValue.ToBool in LoadXml.
        XmlTools.AppendValue(parent, "IsOuConnect", IsOuConnect.ToString)
    End Sub


End Class
