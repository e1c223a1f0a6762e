' Defines a leak-detector interface item that lives in a keyed collection owned by a tubing
' system, plus small holder classes for drawing data. Each item links to a catalogue master, an
' image shape on the tubing system's drawing page, an optional room and a list of catalogue
' options. It reaches its tubing system, floors and rooms through its owner collection, so most
' lookups return empty values while it is detached. State moves in and out through LoadXml and
' AppendXml, which use the same element names, and through Import, which copies another item. The
' remaining classes are plain holders, and ImageItem builds an image name from a key and turns
' such a name back into a key.
Imports Microsoft.VisualBasic
Imports System.Xml
Imports System
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Linq

Imports Belnedex.DrawingObjects

''' <summary>
''' Leak Detector class
''' </summary>
<Serializable()> Public Class LeakDetectorIF
    Inherits SpgDocumentCountKeyObjectItemBase(Of LeakDetectorIFs, LeakDetectorIF)

#Region "Variables"
    Private _order As Integer
    ''' <summary>
    ''' Entry from FixedDatas.LeakDetectorIFs that supplies the model name, the image name and the
    ''' LeakDetector link; it is saved only as its key.
    ''' </summary>
    Private _master As FixedLeakDetectorIF = Nothing
    ''' <summary>
    ''' Not serialized, because the shape belongs to the drawing page; LoadXml or Import rebuilds
    ''' it.
    ''' </summary>
    <NonSerialized()> Private _shape As SdoImageShape = Nothing
    <NonSerialized()> Private _nameText As Comment = Nothing
    ''' <summary>
    ''' Created empty in the constructor and filled only with shared instances from
    ''' FixedDatas.IndoorUnit_Options, looked up by key.
    ''' </summary>
    Private _options As List(Of FixedIndoorUnit_Option)
    Private _room As Room = Nothing
    ''' <summary>
    ''' Cached key of the linked room, where 0 means no room; the Room getter checks it again
    ''' against the tubing system on each read.
    ''' </summary>
    Public RoomKey As Integer = 0
    Private _roomUnoccupied As Boolean = False
    <NonSerialized()> Private _roomNameText As Comment = Nothing
    Private _roomNameShapeKey As Integer = 0
    Private _hasVentilation As Boolean = False
    ''' <summary>
    ''' Defaults to True; while it is True, LoadXml drops the room, the unoccupied flag, ventilation
    ''' and battery-kit options.
    ''' </summary>
    Private _isAnnouncementMode As Boolean = True
    ''' <summary>
    ''' The constructor replaces it with a new empty ControllerAddressItem; LoadXml and AppendXml
    ''' read and write three of its fields.
    ''' </summary>
    Public Property Address As ControllerAddressItem
    ' Indoor-unit link and open state: not set by this program's data.
    Public Property OwnerIndoorUnit As IndoorUnit
    Public Property IsOpen As GlobalModule.IsLeakDetectorIFOpen
#End Region

    Public ReadOnly Property HasIndoorUnitInterface As Boolean
        Get
            Return OwnerIndoorUnit IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Borrowed from the owner collection, and Nothing while the item has no owner, which makes the
    ''' floor and room members fall back to empty results.
    ''' </summary>
    Public ReadOnly Property TubingSystem As TubingSystem
        Get
            If Me._ownerCollection IsNot Nothing Then
                Return Me._ownerCollection.TubingSystem
            Else
                Return Nothing
            End If
        End Get
    End Property
#Region "Properties"
    Public Property Order() As Integer
        Get
            Return _order
        End Get
        Set(ByVal Value As Integer)
            _order = Value
        End Set
    End Property

    Public Property Master() As FixedLeakDetectorIF
        Get
            Return _master
        End Get
        Set(ByVal Value As FixedLeakDetectorIF)
            ' True only when no master has been set yet, so only the first assignment clears the
            ' options; later replacements keep them.
            Dim init As Boolean = (_master Is Nothing)
            _master = Value
            If init = True Then
                _options.Clear()
            End If
        End Set
    End Property

    Public ReadOnly Property ModelName() As String
        Get
            If _master IsNot Nothing Then
                Return _master.ModelName()
            Else
                Return ""
            End If
        End Get
    End Property

    Public Property Shape() As SdoImageShape
        Get
            Return _shape
        End Get
        Set(ByVal Value As SdoImageShape)
            _shape = Value
        End Set
    End Property

    Public Property NameText() As Comment
        Get
            Return _nameText
        End Get
        Set(ByVal Value As Comment)
            _nameText = Value
        End Set
    End Property


    ''' <summary>
    ''' Uses integer division of the shape's layer key, so a LayerKey of 3005 gives floor key 3;
    ''' with no shape the result is 0.
    ''' </summary>
    ReadOnly Property FloorKey() As Integer
        Get
            If _shape Is Nothing Then
                Return 0
            End If
            Return _shape.LayerKey \ 1000
        End Get
    End Property

    ''' <summary>所属階(FloorKey の階、無ければ Nothing)</summary>
    Public ReadOnly Property MasterFloor() As Floor
        Get
            ' Returns Nothing instead of throwing when the tubing system, its floors or the floor
            ' for FloorKey is missing.
            If Me.TubingSystem Is Nothing OrElse Me.TubingSystem.Floors Is Nothing OrElse Not Me.TubingSystem.Floors.Contains(Me.FloorKey) Then Return Nothing
            Return Me.TubingSystem.Floors.Item(Me.FloorKey)
        End Get
    End Property

    ''' <summary>
    ''' In a Building floor structure the name comes from the floor for the shape's layer; otherwise
    ''' it comes from the room's floor; with neither, it is an empty string.
    ''' </summary>
    ReadOnly Property FloorName() As String
        Get
            Dim retFloorName As String = ""
            If Me.TubingSystem IsNot Nothing AndAlso
                Me.TubingSystem.FloorStructure = GlobalModule.FloorStructureKey.Building Then
                If Me.TubingSystem.Floors.Contains(Me.FloorKey) Then
                    retFloorName = _ownerCollection.TubingSystem.Floors(Me.FloorKey).FloorName
                End If
            Else
                If Me.Room IsNot Nothing AndAlso
                    Me.Room.Floor IsNot Nothing Then
                    retFloorName = Me.Room.Floor.FloorName
                End If
            End If
            Return retFloorName
        End Get
    End Property

    Public Property Options() As List(Of FixedIndoorUnit_Option)
        Get
            Return _options
        End Get
        Set(ByVal Value As List(Of FixedIndoorUnit_Option))
            _options = Value
        End Set
    End Property

    ReadOnly Property HasLeakDetector() As Boolean
        Get
            If _master Is Nothing Then
                Return False
            End If
            Return (_master.LeakDetector IsNot Nothing)
        End Get
    End Property

#End Region

    Public Property IsAnnouncementMode() As Boolean
        Get
            Return _isAnnouncementMode
        End Get
        Set(ByVal Value As Boolean)
            _isAnnouncementMode = Value
        End Set
    End Property

    Public ReadOnly Property HasBatteryKit() As Boolean
        Get
            ' True when any option is a battery kit; an empty list gives False.
            Return (From opt As FixedIndoorUnit_Option In _options _
                    Where opt.IsBatteryKit).Any
        End Get
    End Property

    ''' <summary>
    ''' The getter corrects itself: when RoomKey is positive it looks the room up again, and it
    ''' clears both the room and the key if that key is gone or, in a Building structure with
    ''' floors, if the room sits on another floor. Example: RoomKey 7 on floor 2 while the shape is
    ''' on layer 3005 (floor 3) gives Nothing and RoomKey 0.
    ''' </summary>
    Public Property Room() As Room
        Get
            If _ownerCollection IsNot Nothing AndAlso
                TubingSystem IsNot Nothing AndAlso
                RoomKey > 0 Then
                If TubingSystem.Rooms.Contains(RoomKey) = False Then
                    _room = Nothing
                    RoomKey = 0
                ElseIf TubingSystem.Rooms(RoomKey) IsNot _room Then
                    _room = TubingSystem.Rooms(RoomKey)
                End If
                If _room IsNot Nothing Then
                    If TubingSystem.Floors.Any AndAlso
                        TubingSystem.FloorStructure = GlobalModule.FloorStructureKey.Building Then
                        If _room.Floor Is Nothing OrElse
                            _room.Floor.Key <> Me.FloorKey Then
                            _room = Nothing
                            RoomKey = 0
                        End If
                    End If
                End If
            End If
            Return _room
        End Get
        Set(ByVal Value As Room)
            ' The setter keeps RoomKey in step with the reference, so assigning Nothing also
            ' resets the key to 0.
            _room = Value
            If _room IsNot Nothing Then
                RoomKey = _room.Key
            Else
                RoomKey = 0
            End If
        End Set
    End Property

    Public ReadOnly Property RoomName() As String
        Get
            ' Goes through the validating getter, so a room that was dropped yields an empty name.
            If Room IsNot Nothing Then
                Return Room.RoomName
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unoccupied Indicator
    ''' </summary>
    Public Property RoomUnoccupied() As Boolean
        Get
            Return _roomUnoccupied
        End Get
        Set(ByVal Value As Boolean)
            _roomUnoccupied = Value
        End Set
    End Property

    Public Property RoomNameText() As Comment
        Get
            Return _roomNameText
        End Get
        Set(ByVal Value As Comment)
            _roomNameText = Value
        End Set
    End Property

    Public Property RoomNameShapeKey() As Integer
        Get
            Return _roomNameShapeKey
        End Get
        Set(ByVal Value As Integer)
            _roomNameShapeKey = Value
        End Set
    End Property

    Public Property HasVentilation() As Boolean
        Get
            Return _hasVentilation
        End Get
        Set(ByVal Value As Boolean)
            _hasVentilation = Value
        End Set
    End Property

    Public Sub New(ByVal ownerCollection As LeakDetectorIFs, ByVal key As Integer)
        MyBase.New(ownerCollection, key)
        ' Address is cleared and then replaced with a new instance, so every item starts with its
        ' own address object.
        Me.Address = Nothing
        _options = New List(Of FixedIndoorUnit_Option)
        Address = New ControllerAddressItem(Nothing, 0)
    End Sub

    Public Sub Import(ByVal item As LeakDetectorIF)
        Me.Import(item, True)
    End Sub

    ''' <summary>
    ''' When shapeImport is True, a shape is created on the owner's page from the source's pin,
    ''' image and layer if none exists, then the source's shape state is copied in; this needs an
    ''' owner with a tubing system and a source that has a shape.
    ''' </summary>
    Public Sub Import(ByVal item As LeakDetectorIF, ByVal shapeImport As Boolean)
        ' Import Item Properties
        MyBase.Import(item)
        _order = item.Order

        If shapeImport = True Then
            If Me.Shape Is Nothing Then
                Me.Shape = _
                    _ownerCollection.TubingSystem.SdoPage.Shapes.AddImage(item.Shape.Pin, item.Shape.Image, item.Shape.LayerKey)
            End If
            Me.Shape.Import(item.Shape)
            Me.Shape.Refresh()
            ' Tagging the shape with this item lets code that starts from the shape find its
            ' owner.
            Me.Shape.Tag = Me
        End If

        _master = item.Master
        _isAnnouncementMode = item.IsAnnouncementMode
        ' Reading item.Room runs the source's validation first, and RoomKey is then copied as the
        ' source holds it afterwards.
        Me.Room = item.Room
        RoomKey = item.RoomKey
        _roomUnoccupied = item.RoomUnoccupied
        ' The options are rebuilt by key from the catalogue, so the shared catalogue instances are
        ' used and keys the catalogue lacks are dropped.
        _options.Clear()
        For Each opt As FixedIndoorUnit_Option In item.Options
            If FixedDatas.IndoorUnit_Options.Contains(opt.Key) Then
                _options.Add(FixedDatas.IndoorUnit_Options(opt.Key))
            End If
        Next
        _hasVentilation = item.HasVentilation
    End Sub

    ''' <summary>
    ''' Order matters: the master is resolved before the shape because the image depends on it, and
    ''' announcement mode is read before room, options and ventilation because it decides whether
    ''' they load.
    ''' </summary>
    Public Overrides Sub LoadXml(ByVal parent As XmlElement)
        MyBase.LoadXml(parent)

        _order = XmlTools.GetValue(parent, "Order")

        _master = Nothing
        Dim masterKey As String = XmlTools.GetValue(parent, "MasterKey")
        Dim mKey As Integer
        ' An empty MasterKey, a key of 0 or less, or a key missing from the catalogue leaves the
        ' master as Nothing.
        If masterKey.Length > 0 Then
            mKey = CInt(masterKey)
            If mKey > 0 Then
                If FixedDatas.LeakDetectorIFs.Contains(mKey) Then
                    _master = FixedDatas.LeakDetectorIFs(mKey)
                End If
            End If
        End If

        _shape = Nothing
        ' The shape is rebuilt from its saved element; with no master it gets the "exclamation"
        ' image, and a master with an empty image name keeps whatever image the page gave it.
        If parent.Item("Shape") IsNot Nothing Then
            _shape = _
                CType(_ownerCollection.TubingSystem.SdoPage.Shapes.Add(parent.Item("Shape"), Nothing),  _
                    SdoImageShape)
            If _master IsNot Nothing Then
                If _master.ImageName.Length > 0 Then
                    _shape.Image = _ownerCollection.Document.ImageManager.GetImage(_master.ImageName)
                End If
            Else
                _shape.Image = _ownerCollection.Document.ImageManager.GetImage("exclamation")
            End If
            _shape.Tag = Me
        End If

        _isAnnouncementMode = _
                 CBool(XmlTools.GetAttributeValue(parent, "IsAnnouncementMode", CStr(True)))
        If _isAnnouncementMode = True Then
            ' Clearing through the Room setter also resets RoomKey to 0.
            Me.Room = Nothing
            _roomUnoccupied = False
        Else
            RoomKey = _
                CInt(XmlTools.GetAttributeValue(parent,  _
                                                "RoomKey", CStr(0)))
            ' The room is assigned only when the key exists in the tubing system's rooms;
            ' otherwise RoomKey keeps the loaded value until the Room getter clears it.
            If RoomKey > 0 Then
                If _ownerCollection IsNot Nothing AndAlso
                    _ownerCollection.Document IsNot Nothing AndAlso
                    _ownerCollection.TubingSystem.Rooms.Contains(RoomKey) Then
                    Me.Room = _ownerCollection.TubingSystem.Rooms(RoomKey)
                End If
            End If
            ' The room-name shape key is read only once a room has been resolved.
            If _room IsNot Nothing Then
                _roomNameShapeKey = _
                    CInt(XmlTools.GetAttributeValue(parent,  _
                                            "RoomShapeKey", CStr(0)))
            End If
            _roomUnoccupied = _
                 (XmlTools.GetAttributeValue(parent, "RoomUnoccupied", CStr(0)) = "1")
        End If
        ' Only Options1 to Options3 are read; non-numeric or unknown keys are skipped, and battery
        ' kits are skipped in announcement mode; the list is added to, not cleared first.
        For i As Integer = 1 To 3
            Dim key As String = "Options" & i.ToString

            Dim value As String = XmlTools.GetValue(parent, key)
            Dim intValue As Integer = 0
            If Integer.TryParse(value, intValue) Then
                If FixedDatas.IndoorUnit_Options.Contains(intValue) Then
                    If _isAnnouncementMode = False OrElse
                       FixedDatas.IndoorUnit_Options(intValue).IsBatteryKit = False Then

                        _options.Add(FixedDatas.IndoorUnit_Options(intValue))
                    End If
                End If
            End If
        Next

        ' Ventilation is forced to False in announcement mode, whatever the file holds.
        If _isAnnouncementMode = True Then
            _hasVentilation = False
        Else
            _hasVentilation =  _
                CBool(XmlTools.GetAttributeValue(parent, "HasVentilation", CStr(False)))
        End If
        Address.IndoorUnitAddress = XmlTools.GetValue(parent, "IndoorUnitAddress")
        Address.CentralizationAddress = XmlTools.GetValue(parent, "CentralizationAddress")
        Address.TenantName = XmlTools.GetValue(parent, "TenantName")
    End Sub

    ''' <summary>
    ''' Writes the same names LoadXml reads; Room goes through the validating getter, so a stale key
    ''' is not written, and RoomShapeKey comes from RoomNameText's key, not the stored field.
    ''' </summary>
    Public Overrides Sub AppendXml(ByVal parent As XmlElement)
        MyBase.AppendXml(parent)

        XmlTools.AppendValue(parent, "Order", _order.ToString)

        If _master IsNot Nothing Then
            XmlTools.AppendValue(parent, "MasterKey", _
                        _master.Key.ToString)
        End If
        If _shape IsNot Nothing Then
            Dim shape As XmlElement = XmlTools.AppendElement(parent, "Shape")
            _shape.AppendXml(shape)
        End If
        XmlTools.AppendValue(parent, "IsAnnouncementMode", _
            IsAnnouncementMode.ToString)

        If Me.Room IsNot Nothing Then
            XmlTools.AppendValue(parent, "RoomKey", _
                        Me.Room.Key.ToString)
        End If
        If RoomNameText IsNot Nothing Then
            XmlTools.AppendValue(parent, "RoomShapeKey", _
                        RoomNameText.Key.ToString)
        End If
        XmlTools.AppendValue(parent, "RoomUnoccupied", _
                    If(_roomUnoccupied, "1", "0"))
        ' Options are numbered from 1 in list order; all of them are written, but LoadXml reads
        ' back only the first three.
        Dim i As Integer = 0
        For Each opt As FixedIndoorUnit_Option In _options
            XmlTools.AppendValue(parent, "Options" & (i + 1).ToString, _
                                    opt.Key.ToString)
            i += 1
        Next

        XmlTools.AppendValue(parent, "HasVentilation", _
                    HasVentilation.ToString)
        XmlTools.AppendValue(parent, "IndoorUnitAddress", Me.Address.IndoorUnitAddress.ToString)
        XmlTools.AppendValue(parent, "CentralizationAddress", Me.Address.CentralizationAddress.ToString)
        XmlTools.AppendValue(parent, "TenantName", Me.Address.TenantName)
    End Sub

    ''' <summary>
    ''' Links the address to this item and sets a fixed parent indoor-unit number of "-" and a group
    ''' address of "0".
    ''' </summary>
    Public Overridable Sub RefreshAddresses()
        Address.LinkedObject = Me
        Address.ParentIndoorUnitNumber = "-"
        Address.GroupAddress = "0"
    End Sub

End Class
''' <summary>
''' Typed keyed collection of leak-detector interfaces bound to one tubing system, which its items
''' reach through the TubingSystem property.
''' </summary>
<Serializable()> Public Class LeakDetectorIFs
    Inherits SpgDocumentCountKeyCollectionBase(Of LeakDetectorIFs, LeakDetectorIF)

#Region "Variables"

    ' Pointer to owner TubingSystem object
    <NonSerialized()> Private _ts As TubingSystem = Nothing

#End Region

    Public Sub New(ByVal document As Document, _
                            ByVal ts As TubingSystem)
        MyBase.New(document)
        ' The object type is set here, so every collection of this class reports the leak-detector
        ' interface type.
        _objectType = ObjectTypeKeys.LeakDetectorIF
        _ts = ts
    End Sub

    Public ReadOnly Property TubingSystem() As TubingSystem
        Get
            Return _ts
        End Get
    End Property

    ''' <summary>
    ''' Factory override; each item it makes gets this collection as its owner, which is how the
    ''' item reaches the tubing system and the document.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return (New LeakDetectorIF(Me, key))
    End Function

    ''' <summary>
    ''' Clears each item's shape reference before disposing it, and does nothing once the collection
    ''' is marked disposed.
    ''' </summary>
    Public Sub DisposeItems()
        If Not disposed Then
            For Each obj As LeakDetectorIF In items
                obj.Shape = Nothing
                obj.Dispose()
            Next
        End If
    End Sub

End Class

''' <summary>
''' Plain holder for group placement data; the constructor sets keys to 0, the thumbnail key to
''' empty, the type to None, FloorKey and ZOrder to -1 and the pin to the origin, and Import copies
''' every property from another instance.
''' </summary>
Public Class SysItem

#Region "Variable"

    Public Property TubingSystemKey() As Integer

    ''' <summary>
    ''' 換気扇のKey
    ''' </summary>
    Public Property VentilatorKey() As Integer

    ''' <summary>
    ''' 換気扇のサムネイルKey
    ''' </summary>
    Public Property VentilatorThumKey() As String

    ''' <summary>
    ''' 換気扇の形状のタイプ
    ''' </summary>
    Public Property OutType() As GlobalModule.InputModeTypes

    ''' <summary>
    ''' グループ配置点
    ''' </summary>
    Public Property GroupPin() As SdoPoint

    ''' <summary>
    ''' グループのKey
    ''' </summary>
    Public Property GroupShapeKey() As Integer

    ''' <summary>
    ''' フロアのKey
    ''' </summary>
    Public Property FloorKey() As Integer

    ''' <summary>
    ''' グループのZオーダー
    ''' </summary>
    Public Property ZOrder() As Integer

#End Region

    Public Sub New()
        MyBase.New()

        Me.TubingSystemKey = 0
        Me.VentilatorKey = 0
        Me.VentilatorThumKey = String.Empty
        Me.OutType = GlobalModule.InputModeTypes.None
        Me.GroupShapeKey = 0
        Me.FloorKey = -1
        Me.ZOrder = -1
        Me.GroupPin = New SdoPoint(0.0R, 0.0R)

    End Sub

    Public Sub Import(ByVal Item As SysItem)

        Me.TubingSystemKey = Item.TubingSystemKey
        Me.VentilatorKey = Item.VentilatorKey
        Me.VentilatorThumKey = Item.VentilatorThumKey
        Me.OutType = Item.OutType
        Me.GroupShapeKey = Item.GroupShapeKey
        Me.GroupPin = Item.GroupPin
        Me.FloorKey = Item.FloorKey
        Me.ZOrder = Item.ZOrder

    End Sub
End Class

''' <summary>
''' Pairs a catalogue central controller with its image shape; both start as Nothing.
''' </summary>
Public Class CtrlItem

    Public Property Controller() As FixedCentralController
    Public Property Shape() As SdoImageShape

    Public Sub New()

        _Controller = Nothing
        _Shape = Nothing

    End Sub

End Class

''' <summary>
''' Links an owner shape to its text shapes; CommentShapes starts as Nothing, so a list must be
''' assigned before anything is added.
''' </summary>
Public Class InstDiagComment

    Public Property OwnerShape() As SdoShape
    Public Property CommentShapes() As List(Of SdoTextShape)

    Public Sub New()

        Me.OwnerShape = Nothing
        Me.CommentShapes = Nothing

    End Sub

End Class


''' <summary>
''' Holds a legend's group shape, font height and member shapes; every field starts empty, with no
''' list created.
''' </summary>
Public Class LegendItem

    Private _GroupShape As SdoGroupShape
    Private _FontHeight As Single
    Private _Shapes As List(Of SdoShape)

    Public Sub New()
        _GroupShape = Nothing
        ' Assigning Nothing to a Single stores 0.
        _FontHeight = Nothing
        _Shapes = Nothing
    End Sub

    Public Property GroupShape() As SdoGroupShape
        Get
            Return _GroupShape
        End Get
        Set(value As SdoGroupShape)
            _GroupShape = value
        End Set
    End Property

    Public Property FontHeight() As Single
        Get
            Return _FontHeight
        End Get
        Set(value As Single)
            _FontHeight = value
        End Set
    End Property

    Public Property Shapes() As List(Of SdoShape)
        Get
            Return _Shapes
        End Get
        Set(value As List(Of SdoShape))
            _Shapes = value
        End Set
    End Property

End Class

''' <summary>
''' Row and column pair used as a small value type.
''' </summary>
Public Structure LegendCell
    Public Row As Integer
    Public Col As Integer
    Public Sub New(ByVal row As Integer, ByVal col As Integer)
        Me.Row = row
        Me.Col = col
    End Sub
End Structure

''' <summary>
''' Builds and parses image names of the form "imageTemp" plus key plus optional extension, and
''' gathers the shapes that use that image.
''' </summary>
Public Class ImageItem
    Const imageDefualtName As String = "imageTemp"

    Public Property Shapes As List(Of SdoImageShape)
    Public Property ImegeKey As Integer = -1
    Public Property Extension As String = ""

    ''' <summary>
    ''' A key of 5 with extension ".png" gives "imageTemp5.png", a key of -1 or less gives an empty
    ''' string, and a blank extension is left off.
    ''' </summary>
    Public ReadOnly Property ImageName() As String
        Get
            Dim retImageName As String = ""
            If Me.ImegeKey > -1 Then
                retImageName = imageDefualtName
                retImageName += Me.ImegeKey.ToString
                If String.IsNullOrWhiteSpace(Me.Extension) = False Then
                    retImageName += Me.Extension
                End If
            End If
            Return retImageName
        End Get
    End Property

    Public Sub New(ByVal shape As SdoImageShape, ByVal imageKey As Integer, ByVal extension As String)
        Initialize(imageKey, extension)
        ' Initialize must run first because it creates the Shapes list.
        Me.Shapes.Add(shape)
    End Sub

    Public Sub New(ByVal imageKey As Integer, ByVal extension As String)
        Initialize(imageKey, extension)
    End Sub

    Private Sub Initialize(ByVal imageKey As Integer, ByVal extension As String)
        Me.Shapes = New List(Of SdoImageShape)
        Me.ImegeKey = imageKey
        Me.Extension = extension
    End Sub

    ''' <summary>
    ''' Removes every "imageTemp" in the name and parses the rest, so "imageTemp12" gives 12, while
    ''' "imageTemp12.png" fails to parse and gives -1.
    ''' </summary>
    Public Shared Function GetImageKey(ByVal fileName As String) As Integer
        Dim retVal As Integer = -1
        If Integer.TryParse(fileName.Replace(imageDefualtName, ""), retVal) Then
            Return retVal
        Else
            Return -1
        End If
    End Function
End Class
